' Loads a semicolon-separated software list from a text file into a shared dictionary keyed by the
' first field, then answers lookups from it. FillApps must run before GetAppBySWC or
' GetMainSwcBySWC, because diApp stays Nothing until then. Lookups of unknown keys return
' fallbacks instead of failing.
Imports LanreRix.CReg
Public Class CApps
    Public Shared diApp As Dictionary(Of String, AppType)
    Public Shared s_AktMainSWC As String
    Public Shared s_AktAppOrdnerDefault As String

    Public Structure AppType
        Public SWC As String
        Public iID As Short
        Public SWC2 As String
        Public Ordner As String
        Public Name As String
        Public InstallPath As String
        Public UpdatePath As String
        Public dtUpdate As Date
        Public Notiz As String

        ''' <summary>
        ''' Expects at least nine fields in order; a non-date in field 7 or a number outside Short
        ''' range in field 1 throws.
        ''' </summary>
        Public Sub New(ByVal Prop() As String)
            SWC = Prop(0)
            iID = CShort(Val(Prop(1)))
            SWC2 = Prop(2)
            Ordner = Prop(3)
            Name = Prop(4)
            InstallPath = Prop(5)
            UpdatePath = Prop(6)
            dtUpdate = Convert.ToDateTime(Prop(7))
            Notiz = Prop(8)
        End Sub
    End Structure

    Public Shared Function FillApps() As Boolean
        diApp = New Dictionary(Of String, AppType)
        s_SWC(SWC.MAIN) = ""
        Dim sFile As String = CCB.GetLocalHtmlFolder() + "\_CBR\Software.txt"
        Try
            Dim sLines() As String
            Dim sLine As String
            Dim sProp() As String
            If Not IO.File.Exists(sFile) Then Throw New Exception("Software-File nicht vorhanden")
            sLine = IO.File.ReadAllText(sFile)
            sLines = Split(sLine, vbCrLf)
            ' Any exception, including one from a malformed record, ends loading with False and
            ' keeps the entries already added in diApp.
            If Not sLines(0).StartsWith("[<") Then Throw New Exception("Keine gültige Software-Datei")
            'Start bei 1
            For i As Short = 1 To UBound(sLines)
                sProp = Split(sLines(i), ";")
                ' Only lines with exactly nine fields are kept, and for a repeated key the first
                ' record wins.
                If UBound(sProp) <> 8 Then Continue For
                If diApp.ContainsKey(sProp(0)) Then Continue For
                diApp.Add(sProp(0), New AppType(sProp))
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Shared Function GetAppBySWC(ByVal SWC As String) As AppType
        If diApp.ContainsKey(SWC) Then Return diApp(SWC)
        ' Placeholder record with empty strings, ID 0 and Date.MinValue, whose date goes through
        ' ToString and back through the constructor's parse.
        Return New AppType({"", "0", "", "", "", "", "", Date.MinValue.ToString(), ""})
    End Function
    Public Shared Function GetMainSwcBySWC(ByVal SWC As String) As String
        If diApp.ContainsKey(SWC) Then Return diApp(SWC).SWC2
        Return "CADZ"
    End Function
End Class
