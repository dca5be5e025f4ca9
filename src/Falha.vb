''' <summary>
''' Holds one exception message so that ProcessaXML can serialize it as its XML reply when a call
''' fails.
''' </summary>
Public Class Falha
    Public Erro As String

End Class
