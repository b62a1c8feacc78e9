''' <summary>
''' A list of Sysavia Products
''' </summary>
''' <remarks></remarks>
Public Class SysaviaProducts
    ''' <summary>
    ''' Product names are the results of S applied to fixed strings. All lists both products, in
    ''' this order.
    ''' </summary>
    Public Shared ReportTool As String = S("wtrdv~c}luwb~mv")
    Public Shared PhoneControlTool As String = S("\vql~otnkCospw")
    Public Shared All As String() = New String() {ReportTool, PhoneControlTool}
End Class 'SysaviaProducts

Public Class SysaviaLicenses
    ''' <summary>
    ''' License tier names are also produced by S from fixed strings.
    ''' </summary>
    Public Shared Basic As String = S("Ktkb|iw")
    Public Shared Standard As String = S("Mw_bpnu{")
    Public Shared Professional As String = S("Io}byqgtlkw")
    Public Shared Enterprise As String = S("EbwuvcW_bpupwo")
End Class 'SysaviaLicenses
