' Shows the versions of two installed products and edits the connection settings in an INI file.
' On load, the version comes from the registry or from an executable's product version. The
' DefaultConnection section's DerivedFrom key names a second section, whose client identifier and
' IPC servers fill the text boxes. On OK, DefaultConnection and that named section both get the
' same fixed values plus the edited ones, and the application exits. GetINI and WriteINI wrap the
' ANSI profile APIs, and WriteINI's exception is what keeps the form open after a failed write.
Imports Microsoft.Win32

Public Class frmEditor

#Region " Windows API's "

    Private Const LOCALE_SYSTEM_DEFAULT As Int32 = &H800
    Private Declare Function SetLocaleInfo Lib "kernel32" Alias "SetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String) As Boolean
    Private Declare Function GetSystemDefaultLCID Lib "kernel32" Alias "GetSystemDefaultLCID" () As Int32
    ''' <summary>
    ''' The ANSI API copies the value into the caller's string buffer and returns how many
    ''' characters it copied, so callers must pass a preallocated string.
    ''' </summary>
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Returns nonzero on success and zero on failure, and creates the file or section when it does
    ''' not yet exist.
    ''' </summary>
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer

#End Region

#Region "Variables"

    Private AppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Private ProgramFiles As String = "c:\Program Files"

    Private SPVer As String
    ''' <summary>
    ''' Holds only the leading digit of the registry version, as a Decimal.
    ''' </summary>
    Private SPVerNum As Decimal
    Private VPVer As String
    Private VPVerNum As Decimal

#End Region

    Private Sub frm1Vto1GTool_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        'Get Versions and write them on formular
        Try
            ' The WOW6432Node path is tried before the plain SOFTWARE path, and each value is read
            ' twice: once to test it and once to store it.
            If My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Travelport\Smartpoint", "Version", Nothing) <> Nothing Then
                SPVer = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\Travelport\Smartpoint", "Version", Nothing)
                lblSmartpointVersion.Text = lblSmartpointVersion.Text + " " + SPVer
            ElseIf My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Travelport\Smartpoint\", "Version", Nothing) <> Nothing Then
                SPVer = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Travelport\Smartpoint\", "Version", Nothing)
                lblSmartpointVersion.Text = lblSmartpointVersion.Text + " " + SPVer
            Else
                lblSmartpointVersion.Text = lblSmartpointVersion.Text + " Not installed"
            End If
            ' Only the first character is kept, so "10.2" gives 1. When neither key had a value,
            ' SPVer is Nothing and the empty Catch swallows the exception, leaving SPVerNum at 0.
            SPVerNum = CDec(SPVer.Substring(0, 1))
        Catch ex As Exception

        End Try

        If My.Computer.FileSystem.FileExists("c:\fp\swdir\viewpoint.exe") Then
            ' The null-conditional leaves VPVer as Nothing when GetProductVersionInfo returns
            ' Nothing, so the label then just gains a trailing space.
            VPVer = GetProductVersionInfo("c:\fp\swdir\viewpoint.exe")?.ToString()
            lblViewpointVersion.Text = lblViewpointVersion.Text + " " + VPVer
        Else
            ' Unlike the other branches, this one replaces the label text instead of appending to
            ' it.
            lblViewpointVersion.Text = "Viewpoint Version  : Not installed"
        End If

        'LOAD CONFIGURATION
        Dim inifile As String = "c:\fp\machine\dat32com.ini"
        ' A missing key returns the "" default, and each key here mirrors one that btnOK_Click
        ' writes to DefaultConnection.
        Dim type As String = GetINI("DefaultConnection", "type", "", inifile)
        Dim supportsSpecialCharacters As String = GetINI("DefaultConnection", "SupportsSpecialCharacters", "", inifile)
        Dim cliendId As String = GetINI("DefaultConnection", "Client Identifier", "", inifile)
        Dim configServerName As String = GetINI("DefaultConnection", "ConfigServerName", "", inifile)
        Dim iPCName As String = GetINI("DefaultConnection", "IPCName", "", inifile)
        Dim primaryIPCS As String = GetINI("DefaultConnection", "PrimaryIPCS", "", inifile)
        Dim secondaryIPCS As String = GetINI("DefaultConnection", "SecondaryIPCS", "", inifile)
        ' DerivedFrom names the section that holds the connection actually shown and edited below.
        Dim derivedFrom As String = GetINI("DefaultConnection", "DerivedFrom", "", inifile)
        Dim useDNS As String = GetINI("DefaultConnection", "Use DNS", "", inifile)
        Dim usesSpecialCharacters As String = GetINI("DefaultConnection", "UsesSpecialCharacters", "", inifile)
        Dim terminalCharacterMapOut As String = GetINI("DefaultConnection", "TerminalCharacterMapOut", "", inifile)
        Dim terminalCharacterMapIn As String = GetINI("DefaultConnection", "TerminalCharacterMapIn", "", inifile)
        Dim structuredCharacterMapOut As String = GetINI("DefaultConnection", "StructuredCharacterMapOut", "", inifile)
        Dim structuredCharacterMapIn As String = GetINI("DefaultConnection", "StructuredCharacterMapIn", "", inifile)
        Dim forceDownload As String = GetINI("DefaultConnection", "ForceDownload", "", inifile)

        'PRIMARY SECTION

        Dim comm As String = derivedFrom
        ' The same keys are read from the section named by DerivedFrom, and only four of them
        ' reach the form.
        Dim commtype As String = GetINI(comm, "type", "", inifile)
        Dim commsupportsSpecialCharacters As String = GetINI(comm, "SupportsSpecialCharacters", "", inifile)
        Dim commcliendId As String = GetINI(comm, "Client Identifier", "", inifile)
        Dim commconfigServerName As String = GetINI(comm, "ConfigServerName", "", inifile)
        Dim commiPCName As String = GetINI(comm, "IPCName", "", inifile)
        Dim commprimaryIPCS As String = GetINI(comm, "PrimaryIPCS", "", inifile)
        Dim commsecondaryIPCS As String = GetINI(comm, "SecondaryIPCS", "", inifile)
        Dim commderivedFrom As String = ""
        Dim commuseDNS As String = GetINI(comm, "Use DNS", "", inifile)
        Dim commusesSpecialCharacters As String = GetINI(comm, "UsesSpecialCharacters", "", inifile)
        Dim commterminalCharacterMapOut As String = GetINI(comm, "TerminalCharacterMapOut", "", inifile)
        Dim commterminalCharacterMapIn As String = GetINI(comm, "TerminalCharacterMapIn", "", inifile)
        Dim commstructuredCharacterMapOut As String = GetINI(comm, "StructuredCharacterMapOut", "", inifile)
        Dim commstructuredCharacterMapIn As String = GetINI(comm, "StructuredCharacterMapIn", "", inifile)
        Dim comForceDownload As String = GetINI(comm, "ForceDownload", "", inifile)

        ' These four text boxes are the only user-editable inputs that btnOK_Click writes back.
        txtOriginateConnectionName.Text = comm
        txtClientIdentifier.Text = commcliendId
        txtPrimaryIPC.Text = commprimaryIPCS
        txtSecondaryIPC.Text = commsecondaryIPCS

    End Sub


    Private Sub btnOK_Click(sender As System.Object, e As System.EventArgs) Handles btnOK.Click

        ' Must stay the same path as in the Load handler, or the form would read one file and
        ' write another.
        Dim inifile As String = "c:\fp\machine\dat32com.ini"
        'DEFAULT COM
        Try
            ' Each call writes straight to the file, so a failure partway leaves the keys before
            ' it already changed.
            WriteINI("DefaultConnection", "type", "HCM", inifile)
            WriteINI("DefaultConnection", "SupportsSpecialCharacters", "1", inifile)
            WriteINI("DefaultConnection", "Client Identifier", txtClientIdentifier.Text, inifile)
            WriteINI("DefaultConnection", "ConfigServerName", "", inifile)
            WriteINI("DefaultConnection", "IPCName", "", inifile)
            WriteINI("DefaultConnection", "PrimaryIPCS", txtPrimaryIPC.Text, inifile)
            WriteINI("DefaultConnection", "SecondaryIPCS", txtSecondaryIPC.Text, inifile)
            ' Points DefaultConnection at the typed section name, so the next load reads that
            ' section back.
            WriteINI("DefaultConnection", "DerivedFrom", txtOriginateConnectionName.Text, inifile)
            WriteINI("DefaultConnection", "Use DNS", "0", inifile)
            WriteINI("DefaultConnection", "UsesSpecialCharacters", "0", inifile)
            WriteINI("DefaultConnection", "TerminalCharacterMapOut", "TerminalCharacterMapOutHCM.txt", inifile)
            WriteINI("DefaultConnection", "TerminalCharacterMapIn", "TerminalCharacterMapInHCM.txt", inifile)
            WriteINI("DefaultConnection", "StructuredCharacterMapOut", "StructuredCharacterMapOutHCM.txt", inifile)
            WriteINI("DefaultConnection", "StructuredCharacterMapIn", "StructuredCharacterMapInHCM.txt", inifile)
            WriteINI("DefaultConnection", "ForceDownload", "1", inifile)
            'ORIGINATES FROM
            WriteINI(txtOriginateConnectionName.Text, "type", "HCM", inifile)
            ' The named section gets the same values as DefaultConnection, except that its
            ' DerivedFrom is blank.
            WriteINI(txtOriginateConnectionName.Text, "SupportsSpecialCharacters", "1", inifile)
            WriteINI(txtOriginateConnectionName.Text, "Client Identifier", txtClientIdentifier.Text, inifile)
            WriteINI(txtOriginateConnectionName.Text, "ConfigServerName", "", inifile)
            WriteINI(txtOriginateConnectionName.Text, "IPCName", "", inifile)
            WriteINI(txtOriginateConnectionName.Text, "PrimaryIPCS", txtPrimaryIPC.Text, inifile)
            WriteINI(txtOriginateConnectionName.Text, "SecondaryIPCS", txtSecondaryIPC.Text, inifile)
            WriteINI(txtOriginateConnectionName.Text, "DerivedFrom", "", inifile)
            WriteINI(txtOriginateConnectionName.Text, "Use DNS", "0", inifile)
            WriteINI(txtOriginateConnectionName.Text, "UsesSpecialCharacters", "0", inifile)
            WriteINI(txtOriginateConnectionName.Text, "TerminalCharacterMapOut", "TerminalCharacterMapOutHCM.txt", inifile)
            WriteINI(txtOriginateConnectionName.Text, "TerminalCharacterMapIn", "TerminalCharacterMapInHCM.txt", inifile)
            WriteINI(txtOriginateConnectionName.Text, "StructuredCharacterMapOut", "StructuredCharacterMapOutHCM.txt", inifile)
            WriteINI(txtOriginateConnectionName.Text, "StructuredCharacterMapIn", "StructuredCharacterMapInHCM.txt", inifile)
            WriteINI(txtOriginateConnectionName.Text, "ForceDownload", "1", inifile)

        Catch ex As Exception
            ' WriteINI throws when a write fails, so the form stays open with the typed values.
            MsgBox("Update failed!")
            ' Skips Application.Exit below.
            Return
        End Try

        ' The application closes once the update succeeded.
        Application.Exit()

    End Sub

    Private Sub lblPrivateFunction_DoubleClick(sender As Object, e As System.EventArgs) Handles lblPrivateFunction.DoubleClick
        ' Sets a fixed client area of 390 by 641 pixels, and nothing here ever restores the
        ' earlier size.
        Me.ClientSize = New System.Drawing.Size(390, 641)
    End Sub

    ''' <summary>
    ''' Nothing when the file has no product version or it is not a version number.
    ''' </summary>
    Private Function GetProductVersionInfo(filename As String) As Version
        Dim ver As Version = Nothing
        Version.TryParse(FileVersionInfo.GetVersionInfo(filename).ProductVersion, ver)
        Return ver
    End Function

#Region "INI Files"
    Function GetINI(ByVal Section As String, ByVal KeyName As String, ByVal lpDefault As String, ByVal FileName As String) As String
        Dim ret As String
        ' LSet pads the string to 256 characters, giving the API a 256-character buffer, so longer
        ' values come back truncated.
        ret = LSet(ret, 256)
        GetPrivateProfileString(Section, KeyName, lpDefault, ret, Len(ret), FileName)
        ' Cuts at the first null the API wrote: a value "HCM" fills the buffer as "HCM" plus a
        ' null, InStr gives 4, and Left keeps 3 characters.
        Return Strings.Left(ret, InStr(ret, vbNullChar) - 1)
    End Function

    ''' <summary>
    ''' A failed write (the API returns zero) throws a Win32Exception.
    ''' </summary>
    Function WriteINI(ByVal Section As String, ByVal KeyName As String, ByVal lpString As String, ByVal FileName As String) As Long
        Dim Retval As Long
        ' The API's Integer result widens into the Long return value.
        Retval = WritePrivateProfileString(Section, KeyName, lpString, FileName)
        If Retval = 0 Then Throw New ComponentModel.Win32Exception()
        Return Retval
    End Function
#End Region

End Class
