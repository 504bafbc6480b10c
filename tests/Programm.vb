Imports System.Reflection
Imports System.Threading

''' <summary>
''' Startet den Velvevik-Tutor wie MyApplication (FrmBrowser als FrmMain, Application.Run) auf
''' einem eigenen Thread und bedient ihn von den Tests aus; Meldungen (MsgBox) werden gelesen und
''' beantwortet.
''' </summary>
Public Class Programm
    Implements IDisposable

    ''' <summary>
    ''' The application's data folder under HOME; tests look here for downloads, pages and
    ''' favorites.
    ''' </summary>
    Public Shared ReadOnly DatenOrdner As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "Velvevik")
    ''' <summary>
    ''' Both paths come from the environment: MidiOutZeilen reads the output log, and the input file
    ''' feeds MIDI-in events.
    ''' </summary>
    Public Shared ReadOnly MidiOutLog As String = Environment.GetEnvironmentVariable("WINMM_OUT_LOG")
    Public Shared ReadOnly MidiInDatei As String = Environment.GetEnvironmentVariable("WINMM_IN_FILE")

    ''' <summary>
    ''' Starts the form on its own STA thread, as WinForms needs. Then blocks until the form is
    ''' shown and has finished start-up, detected by "Verknüpft" in lblInfo.
    ''' </summary>
    Public Sub New()
        Dim bereit As New ManualResetEvent(False)
        Dim t As New Thread(Sub()
                                FrmMain = New FrmBrowser
                                ' Shown fires once the message loop runs, so from then on Invoke
                                ' calls from the test thread can be processed.
                                AddHandler FrmMain.Shown, Sub() bereit.Set()
                                Application.Run(FrmMain)
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        bereit.WaitOne()
        ' The label is read through Lies, because controls may only be touched on the form's
        ' thread.
        WarteBis(Function() Lies(Function() FrmMain.lblInfo.Text.Contains("Verknüpft")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the main form ends Application.Run and with it the UI thread.
        Tue(Sub() FrmMain.Close())
    End Sub

    Public Shared Function Lies(Of T)(ByVal f As Func(Of T)) As T
        ' Runs f synchronously on the UI thread; exceptions thrown by f reach the caller.
        Return CType(FrmMain.Invoke(f), T)
    End Function

    ''' <summary>
    ''' Polls every 50 ms, for 20 s by default, then throws TimeoutException; the condition runs on
    ''' the test thread, so it must reach controls through Lies.
    ''' </summary>
    Public Shared Sub WarteBis(ByVal bedingung As Func(Of Boolean), Optional ByVal ms As Integer = 20000)
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do Until bedingung()
            If sw.ElapsedMilliseconds > ms Then Throw New TimeoutException("Bedingung nicht erreicht")
            Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>
    ''' Führt die Aktion auf dem Thread des Fensters aus. Jede Meldung, die dabei erscheint, wird
    ''' mit der nächsten Antwort (sonst OK bzw. Ja) geschlossen; zurück kommen ihre Texte.
    ''' </summary>
    Public Shared Function Tue(ByVal aktion As Action, ByVal ParamArray antworten() As DialogResult) As List(Of String)
        ' The action is begun asynchronously so this thread stays free to answer message boxes
        ' that would otherwise block it.
        Return Warte(FrmMain.BeginInvoke(aktion), antworten)
    End Function

    Public Shared Function Warte(ByVal ar As IAsyncResult, ByVal ParamArray antworten() As DialogResult) As List(Of String)
        Dim texte As New List(Of String)
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do Until ar.IsCompleted
            ' After 60 s the exception lists the messages seen and all open forms with their
            ' visibility, to show what the program is waiting on.
            If sw.ElapsedMilliseconds > 60000 Then Throw New TimeoutException("Aktion nicht beendet: " & String.Join(" | ", texte.Distinct) & " / " & Lies(Function() String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(f) f.Name & ":" & f.Visible))))
            Dim box As Form = OffenesFenster("MessageBoxForm")
            If box IsNot Nothing Then
                ' Mono's MessageBoxForm keeps its text in the private field msgbox_text.
                texte.Add(CStr(box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                ' The k-th message takes antworten(k-1), and later ones default to OK; for
                ' example, Tue(a, No) answers the first message No and a second one OK.
                Dim antwort As DialogResult = If(texte.Count <= antworten.Length, antworten(texte.Count - 1), DialogResult.OK)
                FrmMain.Invoke(Sub()
                                   ' Monos Meldungen tragen die Antwort nur im Text ihrer Knöpfe
                                   Dim knoepfe = box.Controls.OfType(Of Button).ToDictionary(Function(b) b.Text.Replace("&", ""))
                                   ' If the wanted button is absent, OK is used, else Yes; a box
                                   ' with neither throws with its text and button names.
                                   If Not knoepfe.ContainsKey(antwort.ToString) Then antwort = If(knoepfe.ContainsKey("OK"), DialogResult.OK, DialogResult.Yes)
                                   If Not knoepfe.ContainsKey(antwort.ToString) Then Throw New Exception(texte.Last & " [" & String.Join(",", knoepfe.Keys) & "]")
                                   knoepfe(antwort.ToString).PerformClick()
                               End Sub)
            End If
            ' Polls every 50 ms until the action completes.
            Thread.Sleep(50)
        Loop
        ' EndInvoke rethrows any exception thrown by the action.
        FrmMain.EndInvoke(ar)
        Return texte
    End Function

    Public Shared Function OffenesFenster(ByVal sTyp As String) As Form
        ' Matches the runtime type name and only visible forms; with several matches, the first in
        ' OpenForms wins.
        Return Lies(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = sTyp AndAlso f.Visible))
    End Function

    Public Shared Function Privat(ByVal o As Object, ByVal sName As String) As Object
        ' Reads a private instance field by reflection.
        Return o.GetType.GetField(sName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(o)
    End Function

    Public Shared Sub Rufe(ByVal o As Object, ByVal sName As String, ByVal ParamArray args() As Object)
        ' Invokes a public or private instance method by name; the name must identify a single
        ' method, as GetMethod treats overloads as ambiguous.
        o.GetType.GetMethod(sName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(o, args)
    End Sub

    ''' <summary>
    ''' Gibt im offenen Datei- oder Ordnerdialog von Mono den Pfad ein und bestätigt ihn.
    ''' </summary>
    Public Shared Sub DialogBestaetigen(ByVal sPfad As String)
        ' Waits for Mono's file or folder dialog form.
        WarteBis(Function() OffenesFenster("DialogForm") IsNot Nothing)
        Dim f As Form = OffenesFenster("DialogForm")
        ' Queued with BeginInvoke and not awaited; the caller awaits the action that opened the
        ' dialog through Warte.
        FrmMain.BeginInvoke(Sub()
                                ' The private owner field leads from the form to the dialog object
                                ' that shows it.
                                Dim dlg As Object = f.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                If TypeOf dlg Is FolderBrowserDialog Then
                                    CType(dlg, FolderBrowserDialog).SelectedPath = sPfad
                                Else
                                    ' The file name box is the first control of exactly type
                                    ' ComboBox with DropDown style.
                                    f.Controls.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = sPfad
                                End If
                                ' Confirms with the first button labelled OK, Open or Save.
                                f.Controls.OfType(Of Button).First(Function(b) {"OK", "Open", "Save"}.Contains(b.Text)).PerformClick()
                            End Sub)
    End Sub

    ''' <summary>Die Zeilen, die der winmm-Stand-in seit der Marke gesendet hat</summary>
    Public Shared Function MidiOut(ByVal iMarke As Integer) As List(Of String)
        ' iMarke is a line count taken earlier from MidiOutZeilen, so skipping it leaves only the
        ' newer lines.
        Return MidiOutZeilen().Skip(iMarke).ToList
    End Function

    Public Shared Function MidiOutZeilen() As List(Of String)
        ' A missing log means nothing has been sent yet, which gives a count of 0.
        If Not File.Exists(MidiOutLog) Then Return New List(Of String)
        ' FileShare.ReadWrite lets the log be read while it is still open for writing.
        Using sr As New StreamReader(New FileStream(MidiOutLog, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            ' Lines are split on LF only, and empty ones are dropped.
            Return sr.ReadToEnd.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList
        End Using
    End Function

    ''' <summary>Maus auf eine Klaviertaste (Index 0..48) drücken und loslassen</summary>
    Public Shared Sub TasteSpielen(ByVal index As Integer)
        ' picTasten is FrmMain's private array of key PictureBoxes; index 24 sounds as 0x3C, as
        ' MusikTests shows.
        Dim taste As PictureBox = CType(Privat(FrmMain, "picTasten"), PictureBox())(index)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        ' Mouse down then up at (5,5) with the left button, the same as a click on the key.
        Rufe(taste, "OnMouseDown", e)
        Rufe(taste, "OnMouseUp", e)
    End Sub
End Class

''' <summary>
''' xUnit creates one Programm for all classes in the "Programm" collection, runs them one after
''' another and disposes it at the end, so the application starts only once.
''' </summary>
<CollectionDefinition("Programm")>
Public Class ProgrammSammlung
    Implements ICollectionFixture(Of Programm)
End Class
