' What sets this part apart in its jobs' tests.
Module Part
    Public Const Title As String = "New Excel Document (.xls)"
    Public Const Extension As String = ".xls"
    Public Const Template As String = "Empty.xls"
End Module
