''' <summary>
''' Holds a TAN registration record: an ID stored as a Double, plus string values for the user name,
''' the password, tan_regno and Col2. Each value sits behind a read/write property with its own
''' private field. Nothing is validated or converted, and the constructor sets no values, so every
''' string starts as Nothing and ID starts as 0.
''' </summary>
Public Class TanRegistrationDto

    Public Sub New()

    End Sub

        Public Property ID() As Double
            Get

                Return _ID

            End Get
            Set(ByVal Value As Double)

                _ID = Value

            End Set
        End Property
        Private _ID As [Double]

    Public Property strUser_Name() As String
        Get

            Return _strUser_Name

        End Get
        Set(ByVal Value As String)

            _strUser_Name = Value

        End Set
    End Property
    Private _strUser_Name As [String]

    Public Property str_Password() As String
        Get

            Return _str_Password

        End Get
        Set(ByVal Value As String)

            _str_Password = Value

        End Set
    End Property
    Private _str_Password As [String]

    Public Property tan_regno() As String
        Get

            Return _tan_regno

        End Get
        Set(ByVal Value As String)

            _tan_regno = Value

        End Set
    End Property
    Private _tan_regno As [String]

    Public Property Col2() As String
        Get

            Return _Col2

        End Get
        Set(ByVal Value As String)

            _Col2 = Value

        End Set
    End Property
    Private _Col2 As [String]



End Class
