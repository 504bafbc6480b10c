' Stand-in für die Lizenzprüfung des Herstellers: Ob ein Freischaltschlüssel gilt, ist dessen
' Geheimnis und steht nicht in diesen Dateien. Dieser Stand-in lehnt jeden Schlüssel ab.
Public Class CLizenzPruefung
    Public Shared Function SchluesselPruefen(ByVal sHardwareCode As String, ByVal sSWC As String, ByVal sKey As String) As Boolean
        Return False
    End Function
End Class
