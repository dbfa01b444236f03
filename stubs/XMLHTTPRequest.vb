' Stand-in for the COM interface MSXML.XMLHTTPRequest, which COM does not give on this machine.
' It holds only the members that 返回网页源码4 calls (see README.md).
Namespace Global.MSXML
    Public Interface XMLHTTPRequest
        Sub open(bstrMethod As String, bstrUrl As String, varAsync As Object)
        Sub setRequestHeader(bstrHeader As String, bstrValue As String)
        Sub send()
        ReadOnly Property readyState As Integer
        ReadOnly Property responseText As String
    End Interface
End Namespace
