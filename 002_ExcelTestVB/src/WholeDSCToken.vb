' Defines data shapes for a JSON-style service reply (Message and RegisterDSCRoot), a symmetric
' encryption helper, and a large company and responsible-person record (CompanyMaster_). The shown
' types do not call one another. EncryptionHelper.Encrypt and Decrypt form a pair that share one
' static key. A string from Encrypt carries its own random IV in front of the ciphertext, so
' Decrypt needs only that string and the same key. CompanyMaster_ is a plain property bag whose
' setters store values unchanged, with no validation.
Imports System.Security.Cryptography
Imports System.IO
Imports Newtonsoft

''' <summary>
''' One entry of the reply's messages list. The property names are lowercase to match the JSON keys,
''' so a name-based serializer such as Json.NET can fill them without attributes.
''' </summary>
Public Class Message
    Public Property code As String
    Public Property type As String
    Public Property desc As String
    ''' <summary>
    ''' Typed Object rather than String, so a null, a string or a nested JSON value can all be held
    ''' here without failing deserialization.
    ''' </summary>
    Public Property fieldName As Object
End Class
''' <summary>
''' Top-level reply for the DSC registration call. When a key is absent from the JSON, reference
''' members stay Nothing and the Boolean members stay False, so callers must check for Nothing
''' before use.
''' </summary>
Public Class RegisterDSCRoot
    Public Property header As Header
    Public Property messages As List(Of Message)
    Public Property errors As List(Of Object)
    Public Property reqId As Object
    Public Property txnId As String
    ''' <summary>
    ''' These Object members take whatever JSON shape arrives. Consumers must cast or inspect the
    ''' runtime type before reading them.
    ''' </summary>
    Public Property dataToSign As Object
    Public Property returnURL As Object
    ''' <summary>
    ''' Non-nullable Booleans cannot tell a missing key from an explicit false; both read as False.
    ''' </summary>
    Public Property showPopUp As Boolean
    Public Property dscCommenced As Boolean
    Public Property ackNum As Object
    Public Property registeredDataResponse As String
End Class
''' <summary>
''' Both methods derive the AES key the same way from the shared key field. Output from Encrypt is
''' therefore readable by Decrypt only while that field is unchanged.
''' </summary>
Public Class EncryptionHelper
    ''' <summary>
    ''' Shared by Encrypt and Decrypt. Changing this value makes every string encrypted earlier
    ''' impossible to decrypt.
    ''' </summary>
    Private Shared ReadOnly key As String = "YOUR_ENCRYPTION_KEY"

    ''' <summary>
    ''' Returns Base64 of the 16-byte IV followed by the ciphertext of the UTF-8 text. It uses the
    ''' provider defaults of CBC mode with PKCS7 padding and a 128-bit block.
    ''' </summary>
    Public Shared Function Encrypt(plainText As String) As String
        ' The key string is padded with spaces or cut to exactly 32 characters before UTF-8
        ' encoding. A 10-character key gets 22 spaces appended, and a 40-character key keeps only
        ' its first 32.
        Using aes As New RijndaelManaged()
            ' Ensure the key is 256 bits (32 bytes)
            aes.Key = System.Text.Encoding.UTF8.GetBytes(key.PadRight(32).Substring(0, 32))
            ' A fresh random IV on every call means encrypting the same text twice gives different
            ' outputs. Callers must not compare ciphertexts to test for equal plaintexts.
            aes.GenerateIV()
            Dim encryptor As ICryptoTransform = aes.CreateEncryptor(aes.Key, aes.IV)

            Using memoryStream As New MemoryStream()
                ' The IV goes into the stream unencrypted and ahead of any ciphertext. Decrypt
                ' depends on this layout when it splits the first BlockSize/8 bytes off as the IV.
                memoryStream.Write(aes.IV, 0, aes.IV.Length)
                Using cryptoStream As New CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write)
                    ' StreamWriter over a stream writes UTF-8 without a byte-order mark. The
                    ' StreamReader in Decrypt reads that encoding back by default.
                    Using streamWriter As New StreamWriter(cryptoStream)
                        streamWriter.Write(plainText)
                    End Using
                End Using
                ' ToArray runs only after the writer and CryptoStream are disposed, because
                ' disposal flushes the last padded block. ToArray still works on the closed
                ' MemoryStream. For example, 5 bytes of text pad to 16, plus the 16-byte IV gives
                ' 32 bytes, which is 44 Base64 characters. Exactly 16 bytes of text gain a whole
                ' padding block, giving 48 bytes and 64 characters.
                Return Convert.ToBase64String(memoryStream.ToArray())
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reverses Encrypt. It decodes the Base64, takes the leading block as the IV and decrypts the
    ''' rest with the same derived key.
    ''' </summary>
    Public Shared Function Decrypt(cipherText As String) As String
        ' Input that is not valid Base64 throws FormatException here, before any cryptographic
        ' object is created.
        Dim fullCipher As Byte() = Convert.FromBase64String(cipherText)

        Using aes As New RijndaelManaged()
            ' With the default 128-bit block size this allocates 16 bytes, the same length Encrypt
            ' wrote in front.
            Dim iv As Byte() = New Byte(aes.BlockSize \ 8 - 1) {}  ' Use (\) for integer division
            ' Holds everything after the IV. For a 44-character input, 32 decoded bytes minus the
            ' 16-byte IV leaves 16 bytes of ciphertext.
            Dim cipher As Byte() = New Byte(fullCipher.Length - iv.Length - 1) {}

            ' The first copy fills the IV from the start of the buffer. The second copy takes the
            ' remainder starting at offset 16.
            Array.Copy(fullCipher, iv, iv.Length)
            Array.Copy(fullCipher, iv.Length, cipher, 0, cipher.Length)

            ' Must match the derivation in Encrypt exactly. Any difference in padding or
            ' truncation produces a different key, and decryption then fails or returns garbage.
            aes.Key = System.Text.Encoding.UTF8.GetBytes(key.PadRight(32).Substring(0, 32))
            ' Setting the IV taken from the input is required; a default IV would corrupt the
            ' first decrypted block.
            aes.IV = iv
            Dim decryptor As ICryptoTransform = aes.CreateDecryptor(aes.Key, aes.IV)

            Using memoryStream As New MemoryStream(cipher)
                Using cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)
                    Using streamReader As New StreamReader(cryptoStream)
                        ' The padding check happens as the final block is read. With a wrong key
                        ' or altered data, it usually throws CryptographicException rather than
                        ' returning text.
                        Return streamReader.ReadToEnd()
                    End Using
                End Using
            End Using
        End Using
    End Function
End Class

''' <summary>
''' Flat holder for a company's identity, address, tax numbers, credentials and option flags, plus a
''' separate set of responsible-person details. Each property only reads or writes its own private
''' field. Callers and any name-based binding must use the names exactly as spelled here.
''' </summary>
Public Class CompanyMaster_

#Region "Property Defination"
    ''' <summary>
    ''' Nullable, so Nothing can mark a record that has no Id yet, unlike the plain Double
    ''' CompanyCode.
    ''' </summary>
    Private _Id As System.Nullable(Of Double)
    Public Property Id() As System.Nullable(Of Double)
        Get
            Return _Id
        End Get
        Set(ByVal value As System.Nullable(Of Double))
            _Id = value
        End Set
    End Property

    Private _AssesseeCode As String
    Public Property AssesseeCode() As String
        Get
            Return _AssesseeCode
        End Get
        Set(ByVal value As String)
            _AssesseeCode = value
        End Set
    End Property

    ''' <summary>
    ''' AYearFrom and AYearTo are non-nullable DateTime values, so an unset value reads as
    ''' DateTime.MinValue rather than Nothing. No check keeps AYearFrom earlier than AYearTo.
    ''' </summary>
    Private _AYearFrom As System.DateTime
    Public Property AYearFrom() As System.DateTime
        Get
            Return _AYearFrom
        End Get
        Set(ByVal value As System.DateTime)
            _AYearFrom = value
        End Set
    End Property

    Private _AYearTo As System.DateTime
    Public Property AYearTo() As System.DateTime
        Get
            Return _AYearTo
        End Get
        Set(ByVal value As System.DateTime)
            _AYearTo = value
        End Set
    End Property


    Private _Company_Flat_Door As String
    Public Property Company_Flat_Door() As String
        Get
            Return _Company_Flat_Door
        End Get
        Set(ByVal value As String)
            _Company_Flat_Door = value
        End Set
    End Property

    Private _Company_Building As String
    Public Property Company_Building() As String
        Get
            Return _Company_Building
        End Get
        Set(ByVal value As String)
            _Company_Building = value
        End Set
    End Property

    Private _Responsible_ChangeAddress As String
    Public Property Responsible_ChangeAddress() As String
        Get
            Return _Responsible_ChangeAddress
        End Get
        Set(ByVal value As String)
            _Responsible_ChangeAddress = value
        End Set
    End Property

    Private _DisplayName As String
    Public Property DisplayName() As String
        Get
            Return _DisplayName
        End Get
        Set(ByVal value As String)
            _DisplayName = value
        End Set
    End Property

    Private _Company_Email As String
    Public Property Company_Email() As String
        Get
            Return _Company_Email
        End Get
        Set(ByVal value As String)
            _Company_Email = value
        End Set
    End Property

    Private _Company_SubDivi As String
    Public Property Company_SubDivi() As String
        Get
            Return _Company_SubDivi
        End Get
        Set(ByVal value As String)
            _Company_SubDivi = value
        End Set
    End Property

    Private _Company_PostOffice As String
    Public Property Company_PostOffice() As String
        Get
            Return _Company_PostOffice
        End Get
        Set(ByVal value As String)
            _Company_PostOffice = value
        End Set
    End Property

    Private _Company_FaxNo As String
    Public Property Company_FaxNo() As String
        Get
            Return _Company_FaxNo
        End Get
        Set(ByVal value As String)
            _Company_FaxNo = value
        End Set
    End Property

    ''' <summary>
    ''' A plain Double that defaults to 0 when never set, so 0 cannot be told apart from an
    ''' unassigned code.
    ''' </summary>
    Private _CompanyCode As Double
    Public Property CompanyCode() As Double
        Get
            Return _CompanyCode
        End Get
        Set(ByVal value As Double)
            _CompanyCode = value
        End Set
    End Property

    Private _CompanyName As String
    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property

    Private _CompanyType As String
    Public Property CompanyType() As String
        Get
            Return _CompanyType
        End Get
        Set(ByVal value As String)
            _CompanyType = value
        End Set
    End Property

    Private _Comapny_PAN As String
    Public Property Comapny_PAN() As String
        Get
            Return _Comapny_PAN
        End Get
        Set(ByVal value As String)
            _Comapny_PAN = value
        End Set
    End Property

    Private _Company_PANWardNo As String
    Public Property Company_PANWardNo() As String
        Get
            Return _Company_PANWardNo
        End Get
        Set(ByVal value As String)
            _Company_PANWardNo = value
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as given. Nothing in this class passes it through EncryptionHelper.
    ''' </summary>
    Private _Password As String
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal value As String)
            _Password = value
        End Set
    End Property

    Private _Pincode As String
    Public Property Pincode() As String
        Get
            Return _Pincode
        End Get
        Set(ByVal value As String)
            _Pincode = value
        End Set
    End Property

    Private _Company_Road_Street As String
    Public Property Company_Road_Street() As String
        Get
            Return _Company_Road_Street
        End Get
        Set(ByVal value As String)
            _Company_Road_Street = value
        End Set
    End Property

    Private _Resp_Flat As String
    Public Property Resp_Flat() As String
        Get
            Return _Resp_Flat
        End Get
        Set(ByVal value As String)
            _Resp_Flat = value
        End Set
    End Property

    Private _Responsible_Building As String
    Public Property Responsible_Building() As String
        Get
            Return _Responsible_Building
        End Get
        Set(ByVal value As String)
            _Responsible_Building = value
        End Set
    End Property

    Private _Resp_Road As String
    Public Property Resp_Road() As String
        Get
            Return _Resp_Road
        End Get
        Set(ByVal value As String)
            _Resp_Road = value
        End Set
    End Property

    Private _Responsible_Area_Locality As String
    Public Property Responsible_Area_Locality() As String
        Get
            Return _Responsible_Area_Locality
        End Get
        Set(ByVal value As String)
            _Responsible_Area_Locality = value
        End Set
    End Property

    Private _Responsible_Town_City As String
    Public Property Responsible_Town_City() As String
        Get
            Return _Responsible_Town_City
        End Get
        Set(ByVal value As String)
            _Responsible_Town_City = value
        End Set
    End Property

    Private _Responsible_Designation As String
    Public Property Responsible_Designation() As String
        Get
            Return _Responsible_Designation
        End Get
        Set(ByVal value As String)
            _Responsible_Designation = value
        End Set
    End Property

    Private _Responsible_FatherName As String
    Public Property Responsible_FatherName() As String
        Get
            Return _Responsible_FatherName
        End Get
        Set(ByVal value As String)
            _Responsible_FatherName = value
        End Set
    End Property

    Private _Responsible_FaxNo As String
    Public Property Responsible_FaxNo() As String
        Get
            Return _Responsible_FaxNo
        End Get
        Set(ByVal value As String)
            _Responsible_FaxNo = value
        End Set
    End Property

    Private _Responsible_Name As String
    Public Property Responsible_Name() As String
        Get
            Return _Responsible_Name
        End Get
        Set(ByVal value As String)
            _Responsible_Name = value
        End Set
    End Property

    Private _Responsible_Email As String
    Public Property Responsible_Email() As String
        Get
            Return _Responsible_Email
        End Get
        Set(ByVal value As String)
            _Responsible_Email = value
        End Set
    End Property

    Private _Responsible_Pincode As String
    Public Property Responsible_Pincode() As String
        Get
            Return _Responsible_Pincode
        End Get
        Set(ByVal value As String)
            _Responsible_Pincode = value
        End Set
    End Property

    Private _Responsible_State As String
    Public Property Responsible_State() As String
        Get
            Return _Responsible_State
        End Get
        Set(ByVal value As String)
            _Responsible_State = value
        End Set
    End Property

    Private _Responsible_TelePhone As String
    Public Property Responsible_TelePhone() As String
        Get
            Return _Responsible_TelePhone
        End Get
        Set(ByVal value As String)
            _Responsible_TelePhone = value
        End Set
    End Property

    Private _Company_State As String
    Public Property Company_State() As String
        Get
            Return _Company_State
        End Get
        Set(ByVal value As String)
            _Company_State = value
        End Set
    End Property

    Private _Comapny_Status As String
    Public Property Comapny_Status() As String
        Get
            Return _Comapny_Status
        End Get
        Set(ByVal value As String)
            _Comapny_Status = value
        End Set
    End Property

    Private _Company_Area_Locality As String
    Public Property Company_Area_Locality() As String
        Get
            Return _Company_Area_Locality
        End Get
        Set(ByVal value As String)
            _Company_Area_Locality = value
        End Set
    End Property

    Private _Company_TANNo As String
    Public Property Company_TANNo() As String
        Get
            Return _Company_TANNo
        End Get
        Set(ByVal value As String)
            _Company_TANNo = value
        End Set
    End Property

    Private _Company_TANWard As String
    Public Property Company_TANWard() As String
        Get
            Return _Company_TANWard
        End Get
        Set(ByVal value As String)
            _Company_TANWard = value
        End Set
    End Property

    Private _Comapny_TelePhone As String
    Public Property Comapny_TelePhone() As String
        Get
            Return _Comapny_TelePhone
        End Get
        Set(ByVal value As String)
            _Comapny_TelePhone = value
        End Set
    End Property

    Private _Company_Town_City As String
    Public Property Company_Town_City() As String
        Get
            Return _Company_Town_City
        End Get
        Set(ByVal value As String)
            _Company_Town_City = value
        End Set
    End Property

    Private _User_Name As String
    Public Property User_Name() As String
        Get
            Return _User_Name
        End Get
        Set(ByVal value As String)
            _User_Name = value
        End Set
    End Property

    Private _WhetherTDSAss As String
    Public Property WhetherTDSAss() As String
        Get
            Return _WhetherTDSAss
        End Get
        Set(ByVal value As String)
            _WhetherTDSAss = value
        End Set
    End Property

    Private _ResponsiblePan As String
    Public Property ResponsiblePan() As String
        Get
            Return _ResponsiblePan
        End Get
        Set(ByVal value As String)
            _ResponsiblePan = value
        End Set
    End Property


    Private _Company_Branch As String
    Public Property Company_Branch() As String
        Get
            Return _Company_Branch
        End Get
        Set(ByVal value As String)
            _Company_Branch = value
        End Set
    End Property

    Private _Comapny_ChangeAddress As String
    Public Property Comapny_ChangeAddress() As String
        Get
            Return _Comapny_ChangeAddress
        End Get
        Set(ByVal value As String)
            _Comapny_ChangeAddress = value
        End Set
    End Property

    ''' <summary>
    ''' Held separately from FYearText. Setting one does not update the other, so callers must keep
    ''' the numeric year and its text in step themselves.
    ''' </summary>
    Private _Company_FinancialYear As Double
    Public Property Company_FinancialYear() As Double
        Get
            Return _Company_FinancialYear
        End Get
        Set(ByVal value As Double)
            _Company_FinancialYear = value
        End Set
    End Property

    Private _FYearText As String
    Public Property FYearText() As String
        Get
            Return _FYearText
        End Get
        Set(ByVal value As String)
            _FYearText = value
        End Set
    End Property

    ''' <summary>
    ''' ITDPassword, strUser_Name and str_Password are independent plain strings with no link to
    ''' User_Name or Password.
    ''' </summary>
    Private _ITDPassword As String
    Public Property ITDPassword() As String
        Get
            Return _ITDPassword
        End Get
        Set(ByVal value As String)
            _ITDPassword = value
        End Set
    End Property

    Private _strUser_Name As String
    Public Property strUser_Name() As String
        Get
            Return _strUser_Name
        End Get
        Set(ByVal value As String)
            _strUser_Name = value
        End Set
    End Property

    Private _str_Password As String
    Public Property str_Password() As String
        Get
            Return _str_Password
        End Get
        Set(ByVal value As String)
            _str_Password = value
        End Set
    End Property

    ''' <summary>
    ''' Integer option values default to 0 and have no range checks. Any integer is accepted, and
    ''' meaning depends entirely on the code that reads them.
    ''' </summary>
    Private _Enable_option As Integer
    Public Property Enable_option() As Integer
        Get
            Return _Enable_option
        End Get
        Set(ByVal value As Integer)
            _Enable_option = value
        End Set
    End Property

    Private _Enable_MultipleHeadOption As Integer
    Public Property Enable_MultipleHeadOption() As Integer
        Get
            Return _Enable_MultipleHeadOption
        End Get
        Set(ByVal value As Integer)
            _Enable_MultipleHeadOption = value
        End Set
    End Property


    Private _Enable_ImportPanOption As Integer
    Public Property Enable_ImportPanOption() As Integer
        Get
            Return _Enable_ImportPanOption
        End Get
        Set(ByVal value As Integer)
            _Enable_ImportPanOption = value
        End Set
    End Property

    Private _Enable_LogInCredentialOption As Integer
    Public Property Enable_LogInCredentialOption() As Integer
        Get
            Return _Enable_LogInCredentialOption
        End Get
        Set(ByVal value As Integer)
            _Enable_LogInCredentialOption = value
        End Set
    End Property

    Private _Enable_EnableSalaryTaxOption As Integer
    Public Property Enable_EnableSalaryTaxOption() As Integer
        Get
            Return _Enable_EnableSalaryTaxOption
        End Get
        Set(ByVal value As Integer)
            _Enable_EnableSalaryTaxOption = value
        End Set
    End Property

    ''' <summary>
    ''' A free-form string with no restricted set of values enforced here.
    ''' </summary>
    Private _BankingStatus As String
    Public Property BankingStatus() As String
        Get
            Return _BankingStatus
        End Get
        Set(ByVal value As String)
            _BankingStatus = value
        End Set
    End Property


#End Region

End Class
