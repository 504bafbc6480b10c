Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' Die Anwendung der aktuellen Seite, ihr Zustand und die Freischaltungen auf diesem Computer.
''' </summary>
Public Class CReg

    ''' <summary>
    ''' Only the volume serial number is used from this Win32 call, so both name buffers are passed
    ''' as Nothing with size 0. A False result means the call failed and the out values are not
    ''' used.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetVolumeInformationA", SetLastError:=True)>
    Private Shared Function GetVolumeInformation(ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As System.Text.StringBuilder, ByVal nVolumeNameSize As Integer, _
        ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, _
        ByVal lpFileSystemNameBuffer As System.Text.StringBuilder, ByVal nFileSystemNameSize As Integer) As Boolean
    End Function

    Public Enum SWC As Short
        MAIN = 1
    End Enum

    ''' <summary>
    ''' The array bound is SWC.MAIN, so it has indices 0 and 1; the shown code reads and writes only
    ''' index MAIN.
    ''' </summary>
    Public Shared s_SWC(SWC.MAIN) As String
    Public Shared i_SoftwareID As Short
    Public Shared s_Softwarename As String = ""
    Public Shared s_DownloadUrl As String = ""
    Public Shared s_UpdateUrl As String = ""

    ''' <summary>
    ''' 0 Keine Software, 1 Download nötig, 2 Update möglich, 3 Demoversion, 4 Vollversion
    ''' </summary>
    Private Shared i_SoftwareState As Short

    ''' <summary>
    ''' The checks run in this order and the first match wins. For example, an installed program
    ''' whose app entry has a dtUpdate newer than the file's last write time gets state 2, even when
    ''' it is unlocked. State 0 needs no lookup at all.
    ''' </summary>
    Public Shared Sub VersionsAnalyse()
        If s_SWC(SWC.MAIN) = "" Then
            i_SoftwareState = 0
            Exit Sub
        End If

        ' An empty path counts the same as a missing file, so both give state 1.
        Dim sPfad As String = CCB.GetAktSoftwarePath()
        If sPfad = "" OrElse Not File.Exists(sPfad) Then
            i_SoftwareState = 1
        ElseIf CApps.GetAppBySWC(s_SWC(SWC.MAIN)).dtUpdate > File.GetLastWriteTime(sPfad) Then
            i_SoftwareState = 2
        ElseIf IsFreigeschaltet(s_SWC(SWC.MAIN)) Then
            i_SoftwareState = 4
        Else
            i_SoftwareState = 3
        End If
    End Sub

    ''' <summary>
    ''' Returns the value from the last VersionsAnalyse call, or 0 before the first one.
    ''' </summary>
    Public Shared Function GetSoftwareSate() As Short
        Return i_SoftwareState
    End Function

    ''' <summary>
    ''' Nur ein gemerkter Schlüssel, den die Lizenzprüfung für diesen Computer annimmt, schaltet frei.
    ''' </summary>
    Public Shared Function IsFreigeschaltet(ByVal sSWC As String) As Boolean
        ' The key is stored per SWC in the VB settings store. A missing entry gives "", which
        ' returns False without running the licence check.
        Dim sKey As String = GetSetting("Lorlenor", sSWC, "Key", "")
        If sKey = "" Then Return False
        ' The check is always bound to the serial number of drive C:, not the drive the program
        ' runs from.
        Return CLizenzPruefung.SchluesselPruefen(GetHardwareCode("C:\"), sSWC, sKey)
    End Function

    ''' <summary>
    ''' Die Seriennummer des Laufwerks, achtstellig hexadezimal.
    ''' </summary>
    Public Shared Function GetHardwareCode(ByVal sDrive As String) As String
        Dim iSerial, iMaxLen, iFlags As Integer
        If Not GetVolumeInformation(sDrive, Nothing, 0, iSerial, iMaxLen, iFlags, Nothing, 0) Then Return ""
        ' Hex gives no leading zeros, so a serial of &H1A2B becomes "00001A2B". A negative serial
        ' already yields eight digits.
        Return Hex(iSerial).PadLeft(8, "0"c)
    End Function

End Class
