''' <summary>
''' Holds one downloaded challan row and has no logic of its own. BSR_Code and Challan_Number are
''' stored as Double, so any leading zeros are not kept. Creation, update and unconsumed-amount
''' update moments are each split into a Date field and a separate TimeSpan field.
''' </summary>
Public Class DowloadedChallanDto
    Public Property Serial_No As Double
    Public Property TAN_No As String
    Public Property Financial_Year As String
    Public Property CIN As String
    Public Property BankReference_Number As String
    Public Property Payment_Date As Date
    Public Property Tender_Date As Date
    Public Property Bank_Name As String
    Public Property BSR_Code As Double
    Public Property Challan_Number As Double
    Public Property Amount As Double
    Public Property Unconsumed_Amount As Double
    Public Property CreateDate As Date
    Public Property UpdateDate As Date
    Public Property CreateTime As TimeSpan
    Public Property UpdateTime As TimeSpan
    Public Property SecCode As String
    Public Property UpdateDtUnconsumed As Date
    Public Property UpdateTimeUnconsumed As TimeSpan
    Public Property MajorHead As String
    Public Property Fyear As Double
    Public Property CompId As Decimal
End Class
