''' <summary>
''' Holds one record for display as plain public fields: a date range, contact and company names,
''' preparer, daytime phone and description.
''' </summary>
Public Class DisplayItemsTable
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public FirstName As String
    Public LastName As String
    Public CompanyName As String
    Public Preparer As String
    Public PhoneDay As String
    Public Decription As String
End Class
