' What sets this part apart in its jobs' tests, which it shares with 001_AlsaRia/tests.
Module Part
    Public Const Title As String = "New Word Document (.doc)"
    Public Const Extension As String = ".doc"
    Public Const Template As String = "Empty.doc"
End Module
