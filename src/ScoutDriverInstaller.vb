' Installs or removes a USB driver package for one of several devices picked on a Windows Forms
' screen, through the DIFx API or, on XP, SetupAPI's SetupCopyOEMInf. On load, CheckOS records the
' OS version and bitness in fields that later choose both the INF file and the install path.
' Clicking a device's picture, shadow label or serial box calls SelectDevice, which stores the
' current device. The install click turns that device's typed serial into a ClassSerialNumber and
' compares it with a fixed per-device threshold to set mIsUSB1. It then pre-installs the matching
' INF, writes a DLL from resources and reports the result code. Removal and the Remove button
' state both use the same fixed-order probe of INF paths.
Option Explicit On
Option Strict On

Public Class ScoutDriverInstaller
  Inherits System.Windows.Forms.Form

#Region "PINVOKE"

  ''' <summary>
  ''' Adds a driver package to the driver store. VBByRefStr passes the VB String by reference. The
  ''' Integer result is a Win32-style error code, compared later with ERROR_SUCCESS and
  ''' ERROR_ALREADY_EXISTS.
  ''' </summary>
  <System.Runtime.InteropServices.DllImport("DIFxAPI.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
  Private Shared Function DriverPackagePreinstall(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
      ByRef DriverPackageInfPath As String, _
              ByVal Flags As Integer) As Integer

  End Function '    DriverPackagePreinstall

  ''' <summary>
  ''' Removes an installed package, given the INF path that the driver store reports for it.
  ''' pNeedReboot is written by the native side.
  ''' </summary>
  <System.Runtime.InteropServices.DllImport("DIFxAPI.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
  Private Shared Function DriverPackageUninstall(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
      ByRef DriverPackageInfPath As String, _
                 ByVal Flags As Integer, _
                 ByVal pInstallerInfo As IntPtr, _
                 ByRef pNeedReboot As Boolean) As Integer

  End Function '    DriverPackageUninstall

  ''' <summary>
  ''' Writes the store path of an installed package into pDestInfPath, whose capacity is given in
  ''' pNumChars. When the buffer is too small, pNumChars is updated with the size needed.
  ''' </summary>
  <System.Runtime.InteropServices.DllImport("DIFxAPI.dll", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
  Private Shared Function DriverPackageGetPath(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
      ByRef DriverPackageInfPath As String, _
                <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> _
                ByRef pDestInfPath As String, _
                ByRef pNumOfChars As Integer) As Integer

  End Function '  DriverPackageGetPath

  ''' <summary>
  ''' Binds explicitly to the ANSI entry point, so every string is marshalled as ANSI. It returns
  ''' nonzero on success rather than an error code.
  ''' </summary>
  <System.Runtime.InteropServices.DllImport("SETUPAPI.DLL", EntryPoint:="SetupCopyOEMInfA", SetLastError:=True, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, ExactSpelling:=True, CallingConvention:=System.Runtime.InteropServices.CallingConvention.StdCall)> _
  Public Shared Function SetupCopyOEMInf(ByVal SourceInfFileName As String, _
                                         ByVal OEMSouceMediaLocation As String, _
                                         ByVal OEMSourceMediaType As Integer, _
                                         ByVal CopyStyle As Integer, _
                                         ByVal DestinationInfFileName As String, _
                                         ByVal DestinationInfFileNameSize As Integer, _
                                         ByVal RequiredSize As Integer, _
                                         ByVal DestinationInfFileNameComponent As String) As Integer
  End Function

#End Region

#Region "DEFINES"

  Private Enum EnumOS
    Unknown = 0
    Win_2000 = 1
    Win_XP = 2
    Win_2003 = 3
    Win_Vista = 4
    Win_7 = 5
    Win_8 = 6
    Win_10 = 7
  End Enum '    EnumOS

  ''' <summary>
  ''' None means nothing is selected. Piccolo has no serial box, so it never takes part in the
  ''' threshold test.
  ''' </summary>
  Private Enum EnumDevice
    None = 0
    Bridge = 1
    Piccolo = 2
    DockingBase = 3
    Epp2Usb = 4
  End Enum '    EnumDevice

  ''' <summary>
  ''' These are SetupAPI copy-style bits. SP_COPY_NEWER and SP_COPY_NEWER_OR_SAME share the same bit
  ''' (4), so either name sends the same flag.
  ''' </summary>
  Private Enum EnumCopyStyle
    SP_COPY_DELETESOURCE = (1 << 0)
    SP_COPY_REPLACEONLY = (1 << 1)
    SP_COPY_NEWER = (1 << 2)
    SP_COPY_NEWER_OR_SAME = (1 << 2)
    SP_COPY_NOOVERWRITE = (1 << 3)
    SP_COPY_NODECOMP = (1 << 4)
    SP_COPY_LANGUAGEAWARE = (1 << 5)
    SP_COPY_SOURCE_ABSOLUTE = (1 << 6)
    SP_COPY_SOURCEPATH_ABSOLUTE = (1 << 7)
    SP_COPY_IN_USE_NEEDS_REBOOT = (1 << 8)
    SP_COPY_FORCE_IN_USE = (1 << 9)
    SP_COPY_NOSKIP = (1 << 10)
    SP_FLAG_CABINETCONTINUATION = (1 << 11)
    SP_COPY_FORCE_NOOVERWRITE = (1 << 12)
    SP_COPY_FORCE_NEWER = (1 << 13)
    SP_COPY_WARNIFSKIP = (1 << 14)
    SP_COPY_NOBROWSE = (1 << 15)
    SP_COPY_NEWER_ONLY = (1 << 16)
  End Enum '    EnumCopyStyle

  ''' <summary>
  ''' Tells SetupCopyOEMInf how to read its source location. The XP path uses SPOST_PATH with a
  ''' folder.
  ''' </summary>
  Private Enum EnumOEMSourceMediaType
    SPOST_NONE = 0
    SPOST_PATH = 1
    SPOST_URL = 2
    SPOST_MAX = 3
  End Enum '    EnumOEMSourceMediaType
#End Region

#Region "CONSTANTS"
  ''' <summary>
  ''' Win32 result codes matched against the DIFx results. 183 is shown to the user as "already
  ''' present" rather than as an error.
  ''' </summary>
  Const ERROR_SUCCESS As Integer = 0
  Const ERROR_ALREADY_EXISTS As Integer = 183
  Const ERROR_ACCESS_DENIED As Integer = 5

  ''' <summary>
  ''' Bit flags for the DIFx calls, combined with Or. Preinstall always adds LEGACY_MODE, and
  ''' uninstall uses DELETE_FILES with SILENT.
  ''' </summary>
  Const DRIVER_PACKAGE_REPAIR As Integer = &H1
  Const DRIVER_PACKAGE_SILENT As Integer = &H2
  Const DRIVER_PACKAGE_FORCE As Integer = &H4
  Const DRIVER_PACKAGE_ONLY_IF_DEVICE_PRESENT As Integer = &H8
  Const DRIVER_PACKAGE_LEGACY_MODE As Integer = &H10
  Const DRIVER_PACKAGE_DELETE_FILES As Integer = &H20

#End Region

#Region "PRIVATE VARIABLES"
  ''' <summary>
  ''' Set only by CheckOS. Install, load and remove logic all branch on whether it equals Win_XP.
  ''' </summary>
  Private mOS As EnumOS = EnumOS.Unknown
  Private mIs64Bit As Boolean = False
  ''' <summary>
  ''' Written by SelectDevice and read by the install click to decide which serial box and threshold
  ''' to use.
  ''' </summary>
  Private mCurrentDevice As EnumDevice = EnumDevice.None
  ''' <summary>
  ''' Reset to False at the start of every install click. It stays False for Piccolo or when no
  ''' serial was typed, which sends the install down the non-USB1 path.
  ''' </summary>
  Private mIsUSB1 As Boolean = False
  ''' <summary>
  ''' Set True only for OS version 6.2 and 6.3. On the 64-bit USB1 path it makes the install ask a
  ''' Yes/No confirmation before going on.
  ''' </summary>
  Private mDisabilitaFirma As Boolean = False
#End Region

#Region "PRIVATE CLASS"
  'La classe ClassSerialNumber è definita dai seguenti membri public:
  '   ValuePart = Valore numerico del numero seriale (per serial 470X = 470)
  '   TextPart = Parte testuale del numero seriale (per serial 470X = "X")
  '
  'Sono implementati gli operatori < e > che operano come segue per le 470X, 502X:
  '   470X < 502X = true
  '   470X > 502X = false
  Private Class ClassSerialNumber

#Region "PUBLIC PROPERTIES"

    Public ReadOnly Property ValuePart() As Integer
      Get
        Return mValuePart
      End Get
    End Property

    Public ReadOnly Property TextPart() As String
      Get
        Return mTextPart
      End Get
    End Property
#End Region 'PUBLIC PROPERTIES

#Region "PUBLIC METHODS"

    ''' <summary>
    ''' Splits a serial at its first non-digit character: digits before it become ValuePart, and
    ''' everything from it on becomes TextPart. For example, "47A5" gives 47 and "A5". A serial that
    ''' starts with a letter, or an empty string, makes Integer.Parse throw FormatException. Digits
    ''' beyond Integer range throw OverflowException. The install click catches both.
    ''' </summary>
    Public Sub New(ByVal sn As String)

      Dim idx As Integer = 0
      Dim isMixed As Boolean = False
      Dim idxMixed As Integer = 0

      ' Stops at the first character that is not in mNumMask. Later characters are never checked,
      ' so they may be digits or letters.
      For idx = 0 To sn.Length - 1
        If mNumMask.IndexOf(sn.Substring(idx, 1)) < 0 Then
          isMixed = True
          idxMixed = idx
          Exit For
        End If
      Next idx


      If isMixed Then
        'Caso della stringa mista letteri-numeri
        mValuePart = Integer.Parse(sn.Substring(0, idxMixed))
        mTextPart = sn.Substring(idxMixed, sn.Length - idxMixed)
      Else
        'Caso della stringa di soli numeri
        mValuePart = Integer.Parse(sn)
        mTextPart = ""
      End If
    End Sub

    '------------------------------------------------------------------------------------------
    ' Function     : <
    ' Class        : ClassSerialNumber
    ' Description  : Operatore minore di
    ' Parameters   : ByVal c1, c2 as ClassSerialNumber
    ' Return value : Boolean
    '------------------------------------------------------------------------------------------
    Public Shared Operator <(ByVal c1 As ClassSerialNumber, ByVal c2 As ClassSerialNumber) As Boolean
      ' Orders two serials by TextPart first and ValuePart only on a tie. Before comparing, the
      ' shorter text is left-padded with spaces, and a space sorts before any letter. Example:
      ' "470X" against "471AV" compares " X" with "AV". The space makes the first smaller, so this
      ' returns True whatever the numbers. An all-digit serial such as "500" becomes "  " against
      ' "AV" and is also smaller.
      Dim val1 As Integer = 0
      Dim txt1 As String = String.Empty
      Dim val2 As Integer = 0
      Dim txt2 As String = String.Empty

      ' Definizione valori delle parti del serial number
      val1 = c1.ValuePart()
      txt1 = c1.TextPart()
      val2 = c2.ValuePart()
      txt2 = c2.TextPart()

      ' Aggiunge eventuali spazio iniziali
      If txt1.Length < txt2.Length Then
        txt1 = StrDup(txt2.Length - txt1.Length, " ") + txt1
      End If
      If txt1.Length > txt2.Length Then
        txt2 = StrDup(txt1.Length - txt2.Length, " ") + txt2
      End If

      '
      ' Ora che le lunghezze delle parti testuali dei due serial number
      ' sono le uguali possiamo confrontarle
      '
      If txt1 < txt2 Then
        ' The text part decides the result as soon as the two texts differ. In that case ValuePart
        ' is never looked at.
        Return True
      ElseIf txt1 > txt2 Then
        Return False
      Else
        ' Equal texts fall back to the numbers. For example, "1000" against "1071" has "" equal to
        ' "", so the result is 1000 < 1071, which is True.
        Return (val1 < val2)
      End If

    End Operator

    '------------------------------------------------------------------------------------------
    ' Function     : >
    ' Class        : ClassSerialNumber
    ' Description  : Operatore maggiore di
    ' Parameters   : ByVal c1, c2 as ClassSerialNumber
    ' Return value : Boolean
    '------------------------------------------------------------------------------------------
    Public Shared Operator >(ByVal c1 As ClassSerialNumber, ByVal c2 As ClassSerialNumber) As Boolean
      ' This mirrors operator < with both directions swapped. As a result, for two serials with
      ' equal parts, neither < nor > is True.
      Dim val1 As Integer = 0
      Dim txt1 As String = String.Empty
      Dim val2 As Integer = 0
      Dim txt2 As String = String.Empty

      ' Definizione valori delle parti del serial number
      val1 = c1.ValuePart()
      txt1 = c1.TextPart()
      val2 = c2.ValuePart()
      txt2 = c2.TextPart()

      ' Aggiunge eventuali spazio iniziali
      If txt1.Length < txt2.Length Then
        txt1 = StrDup(txt2.Length - txt1.Length, " ") + txt1
      End If
      If txt1.Length > txt2.Length Then
        txt2 = StrDup(txt1.Length - txt2.Length, " ") + txt2
      End If

      '
      ' Ora che le lunghezze delle parti testuali dei due serial number
      ' sono le uguali possiamo confrontarle
      '
      If txt1 > txt2 Then
        Return True
      ElseIf txt1 < txt2 Then
        Return False
      Else
        ' With equal padded texts, for example "1100X" against "1071X", the result is 1100 > 1071,
        ' which is True.
        Return (val1 > val2)
      End If

    End Operator
#End Region 'PUBLIC METHODS

#Region "PRIVATE MEMBERS"
    'Valore numero di serie
    '--------------------------------------------------
    Private mValuePart As Integer = 0

    'Valore parte testuale del numero di serie
    '-----------------------------------------
    Private mTextPart As String = String.Empty

    'Caratteri numerici ammessi
    '-----------------------------------------
    Private mNumMask As String = "0123456789"

#End Region 'PRIVATE MEMBERS

  End Class '    ClassSerialNumber

#End Region

#Region "PRIVATE METHODS"
  ''' <summary>
  ''' A silent install adds DRIVER_PACKAGE_SILENT. LEGACY_MODE is sent in both cases. The DIFx error
  ''' code is returned unchanged so that the caller can map it to a message.
  ''' </summary>
  Private Function PreInstallDriver(ByVal fileName As String, ByVal silentInstall As Boolean) As Integer
    Dim Flags As Integer = 0

    If (silentInstall) Then
      Flags = DRIVER_PACKAGE_SILENT Or DRIVER_PACKAGE_LEGACY_MODE
    Else
      Flags = DRIVER_PACKAGE_LEGACY_MODE
    End If
    Return DriverPackagePreinstall(fileName, Flags)
  End Function

  Private Function UninstallDriver(ByVal PackageInfPath As String) As Integer
    Dim Flags As Integer = DRIVER_PACKAGE_DELETE_FILES Or DRIVER_PACKAGE_SILENT
    Dim pNeedReboot As Boolean = False

    ' Nothing is passed as the installer-info pointer. The reboot flag the API writes into
    ' pNeedReboot is dropped, and the caller sees only the error code.
    Return DriverPackageUninstall(PackageInfPath, Flags, Nothing, pNeedReboot)
  End Function

  ''' <summary>
  ''' The XP install path. It copies the package folder from beside the executable into a fixed
  ''' folder on C:, overwriting existing files. It then registers the INF from there with
  ''' SetupCopyOEMInf, so the INF and its files must sit together in that folder.
  ''' </summary>
  Private Function PreInstallDriverXP(ByVal infFile As String) As Integer
    ' Copia il driver nella directory c:\keratron\drivers\WindowsXP
    If Not IO.Directory.Exists("c:\keratron\drivers") Then
      IO.Directory.CreateDirectory("c:\keratron\drivers")
    End If

    ' The destination must exist before SetupCopyOEMInf runs, because the INF path passed to it
    ' points into this copy.
    My.Computer.FileSystem.CopyDirectory(Application.StartupPath + "\WindowsXP", "c:\keratron\drivers\WindowsXP", True)

    ' Chiama SetupCopyOEMInf
    If SetupCopyOEMInf("C:\Keratron\Drivers\WindowsXP\" + infFile, "C:\Keratron\Drivers\WindowsXP", EnumOEMSourceMediaType.SPOST_PATH, EnumCopyStyle.SP_COPY_NEWER_OR_SAME, Nothing, 0, 0, Nothing) = 1 Then
      ' SetupCopyOEMInf's nonzero success value is mapped to ERROR_SUCCESS so that callers can
      ' treat every installer result the same way. Failure is reported as the fixed code 1.
      Return ERROR_SUCCESS
    Else
      Return 1
    End If

  End Function

  ''' <summary>
  ''' Returns the driver-store path of an installed package, or "" when none is found. Callers use
  ''' "" as "not installed".
  ''' </summary>
  Private Function GetDriverPath(ByVal infFile As String) As String
    Dim pNumChars As Integer = 256
    Dim DestInfPath As String = String.Empty
    Dim err As Integer

    ' Fills the ByRef string with 255 spaces so the native call has room to write. pNumChars
    ' starts at 256, which includes the terminator.
    DestInfPath = DestInfPath.PadLeft(pNumChars - 1)

    ' Chiama il metodo PINVOKE per trovare il path del driver specificato
    err = DriverPackageGetPath(infFile, DestInfPath, pNumChars)
    ' 122 is treated as "buffer too short". The first call has already put the required size into
    ' pNumChars, so the string is re-padded to that length and the call is made again.
    If (err = 122) Then
      ' Buffer troppo corto, il driver è presente,  servono piu' caratteri
      DestInfPath = DestInfPath.PadLeft(pNumChars - 1)
      err = DriverPackageGetPath(infFile, DestInfPath, pNumChars)
    End If

    ' Trim removes the padding. If the API leaves the buffer as spaces, the result is "".
    Return Trim(DestInfPath)
  End Function

  ''' <summary>
  ''' Fills lblOS, mOS, mDisabilitaFirma and mIs64Bit from Environment.OSVersion. It has to run
  ''' before anything that reads mOS, which is why the form's Load handler calls it first.
  ''' </summary>
  Private Sub CheckOS()
    Dim os As OperatingSystem

    os = Environment.OSVersion
    Dim appendMsg As String = CStr(IIf(Environment.Is64BitOperatingSystem, " (64 bit)", " (32 bit)"))

    ' The defaults are reset first, so any version not matched below leaves mOS as Unknown and
    ' mDisabilitaFirma as False.
    mOS = EnumOS.Unknown
    mDisabilitaFirma = False
    If os.Platform = PlatformID.Win32NT Then
      Select Case os.Version.Major
        Case 5
          Select Case (os.Version.Minor)
            Case 0
              lblOS.Text = "Windows 2000" + appendMsg
              mOS = EnumOS.Win_2000
              Exit Select
            Case 1
              lblOS.Text = "Windows XP" + appendMsg
              Me.mOS = EnumOS.Win_XP
              Exit Select
            Case 2
              lblOS.Text = "Windows 2003" + appendMsg
              Me.mOS = EnumOS.Win_2003
              Exit Select
            Case Else
              lblOS.Text = "Unknown Windows version" + appendMsg
              Exit Select
          End Select
          Exit Select
        Case 6
          Select Case (os.Version.Minor)
            Case 0
              lblOS.Text = "Windows Vista / Windows 2008" + appendMsg
              mOS = EnumOS.Win_Vista
              Exit Select
            Case 1
              lblOS.Text = "Windows 7 / Windows 2008 R2" + appendMsg
              mOS = EnumOS.Win_7
              Exit Select
            Case 2
              lblOS.Text = "Windows 8" + appendMsg
              mOS = EnumOS.Win_8
              ' 6.2 and 6.3 both map to Win_8, and they are the only versions that set
              ' mDisabilitaFirma.
              mDisabilitaFirma = True
              Exit Select
            Case 3
              lblOS.Text = "Windows 8.1" + appendMsg
              mOS = EnumOS.Win_8
              mDisabilitaFirma = True
              Exit Select
            Case Else
              lblOS.Text = "Unknown Windows version" + appendMsg
              mOS = EnumOS.Unknown
              Exit Select
          End Select
          Exit Select
        ' Major versions other than 5 and 6 keep mOS as Unknown and leave lblOS unchanged. This
        ' sends the install down the DIFx, non-XP path.
        Case Else
          Exit Select
      End Select
    End If
    ' Bitness is read from the OS, not from the process, and it picks the 64-bit USB1 branch in
    ' the install click.
    mIs64Bit = Environment.Is64BitOperatingSystem
  End Sub

  ''' <summary>
  ''' Clears the highlight on every device's labels, then highlights only the chosen one. This way
  ''' exactly one device appears selected, or none for EnumDevice.None.
  ''' </summary>
  Private Sub SelectDevice(ByVal device As EnumDevice)
    Dim selection As System.Drawing.Color = System.Drawing.Color.Bisque

    ' Set all nonselected shadow to the defaukt color
    lblShadowBridge.BackColor = System.Drawing.SystemColors.Control
    lblShadowDockingBase.BackColor = System.Drawing.SystemColors.Control
    lblShadowEpp2Usb.BackColor = System.Drawing.SystemColors.Control
    lblShadowPiccolo.BackColor = System.Drawing.SystemColors.Control
    lblSNBridge.BackColor = System.Drawing.SystemColors.Control
    lblSNDockingBase.BackColor = System.Drawing.SystemColors.Control
    lblSNEpp2Usb.BackColor = System.Drawing.SystemColors.Control

    ' Set the cuttent device and change the device shadow color
    mCurrentDevice = device
    ' The Piccolo case has no serial label, so only its shadow label is coloured.
    Select Case device
      Case EnumDevice.Bridge
        lblShadowBridge.BackColor = selection
        lblSNBridge.BackColor = selection
        Exit Select
      Case EnumDevice.DockingBase
        lblShadowDockingBase.BackColor = selection
        lblSNDockingBase.BackColor = selection
        Exit Select
      Case EnumDevice.Epp2Usb
        lblShadowEpp2Usb.BackColor = selection
        lblSNEpp2Usb.BackColor = selection
        Exit Select
      Case EnumDevice.Piccolo
        lblShadowPiccolo.BackColor = selection
    End Select
  End Sub
#End Region

#Region "PRIVATE EVENT HANDLER"

  ''' <summary>
  ''' The flow is: read the selected device's serial, decide mIsUSB1, install the INF that fits the
  ''' OS and bitness, replace the DLL from resources, show the result, and refresh the Remove
  ''' button. The DLL is written whatever err the driver step returned.
  ''' </summary>
  Private Sub btnInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInstall.Click
    Dim err As Integer = 0
    Dim fileName As String = String.Empty
    Dim fs As System.IO.FileStream = Nothing
    Dim serialNumber As ClassSerialNumber = Nothing
    Dim usb1SN As ClassSerialNumber = Nothing

    ' Determina se è presente un USB1
    mIsUSB1 = False
    ' A serial the parser rejects stops the whole handler, so nothing is installed or written.
    Try
      Select Case mCurrentDevice
        Case EnumDevice.Bridge
          If (txtSNBridge.Text <> "") Then
            serialNumber = New ClassSerialNumber(txtSNBridge.Text)
            ' The threshold differs for each device. A serial that sorts below it under
            ' ClassSerialNumber's ordering sets mIsUSB1.
            usb1SN = New ClassSerialNumber("471AV")
            mIsUSB1 = serialNumber < usb1SN
          End If

        Case EnumDevice.DockingBase
          If (txtSNDockingBase.Text <> "") Then
            serialNumber = New ClassSerialNumber(txtSNDockingBase.Text)
            usb1SN = New ClassSerialNumber("221AV")
            mIsUSB1 = serialNumber < usb1SN
          End If

        Case EnumDevice.Epp2Usb
          If (txtSNEpp2Usb.Text <> "") Then
            serialNumber = New ClassSerialNumber(txtSNEpp2Usb.Text)
            usb1SN = New ClassSerialNumber("1071")
            mIsUSB1 = serialNumber < usb1SN
          End If

      End Select
    Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is OverflowException
      ' A serial that starts with a letter, or whose digits are beyond Integer range, can't be read.
      System.Windows.Forms.MessageBox.Show("Invalid serial number.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Exit Sub
    End Try

    ' Without USB1, both 32-bit and 64-bit systems use the same INF and the same DLL resource.
    ' Only XP and later versions differ.
    Select Case mIsUSB1
      Case False
        ' Gestisce i casi x86 e x64 USB2
        If mOS = EnumOS.Win_XP Then
          err = PreInstallDriverXP("optusb_XP.inf")
        Else
          err = PreInstallDriver(Application.StartupPath + "\Windows Vista-7\optusb_Vista.inf", True)
        End If

        ' Installa la bridge serial DLL in kerusbcyp.dll
        fileName = System.Environment.GetFolderPath(Environment.SpecialFolder.System) + "\kerusbcyp.dll"
        ' The existing file is deleted and a new one is created, so the system folder always ends
        ' up holding exactly the bytes of the resource.
        If IO.File.Exists(fileName) Then IO.File.Delete(fileName)
        fs = New IO.FileStream(fileName, IO.FileMode.Create)
        Dim w As New IO.BinaryWriter(fs)
        w.Write(My.Resources.kerusbcypALL, 0, My.Resources.kerusbcypALL.Length)
        w.Close()
        fs.Close()

      Case True
        ' USB1 on a 32-bit OS mirrors the path above but uses the SL INF and a non-silent
        ' preinstall.
        If (Not mIs64Bit) Then
          ' Gestisce il caso x86 USB1
          If mOS = EnumOS.Win_XP Then
            err = PreInstallDriverXP("optusb_SL.inf")
          Else
            err = PreInstallDriver(Application.StartupPath + "\Windows Vista-7\optusb_SL.inf", False)
          End If

          ' Installa la bridge serial DLL in kerusbcyp.dll
          fileName = System.Environment.GetFolderPath(Environment.SpecialFolder.System) + "\kerusbcyp.dll"
          If IO.File.Exists(fileName) Then IO.File.Delete(fileName)
          fs = New IO.FileStream(fileName, IO.FileMode.Create)
          Dim w As New IO.BinaryWriter(fs)
          w.Write(My.Resources.kerusbcypALL, 0, My.Resources.kerusbcypALL.Length)
          w.Close()
          fs.Close()
        Else
          ' Gestisce il caso x64 USB1
          If Me.mDisabilitaFirma Then
            ' Verifica se la firma del driver è disabilitata
            If mDisabilitaFirma AndAlso (MessageBox.Show("Are you sure already have disabled signature drivers verification from your OS?", "Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No) Then
              Exit Sub
            End If
          End If
          ' The 64-bit USB1 path has no XP branch and always uses DIFx with the INF from a
          ' separate folder.
          err = PreInstallDriver(Application.StartupPath + "\Usb1_64drivers\optusb_SL.inf", False)

          ' Installa la bridge serial DLL in kerusbcyp.dll
          fileName = System.Environment.GetFolderPath(Environment.SpecialFolder.SystemX86) + "\kerusbcyp.dll"
          ' This writes the 64-bit resource into the SystemX86 folder rather than System.
          If IO.File.Exists(fileName) Then IO.File.Delete(fileName)
          fs = New IO.FileStream(fileName, IO.FileMode.Create)
          Dim w As New IO.BinaryWriter(fs)
          w.Write(My.Resources.kerusbcyp64, 0, My.Resources.kerusbcyp64.Length)
          w.Close()
          fs.Close()
        End If
    End Select

    ' Unknown codes are shown in hexadecimal. Example: 1 from PreInstallDriverXP shows "Error
    ' code: 1".
    If (err = ERROR_SUCCESS) Then
      System.Windows.Forms.MessageBox.Show("Driver installed OK.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
    ElseIf (err = ERROR_ALREADY_EXISTS) Then
      System.Windows.Forms.MessageBox.Show("Driver already present.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
    Else
      System.Windows.Forms.MessageBox.Show("Error installing driver." + vbCrLf + "Error code: " + Hex(err), "Warning", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If

    ' On XP, Remove is always disabled after an install, because removal depends on the DIFx path
    ' lookup.
    If (mOS <> EnumOS.Win_XP) Then
      btnRemove.Enabled = PackagePresent()
    Else
      btnRemove.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Looks for the first installed package in a fixed order of five INF paths and uninstalls only
  ''' that one. The order must match PackagePresent.
  ''' </summary>
  Private Sub btnRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRemove.Click
    Dim driverPath As String = String.Empty
    Dim err As Integer = 0

    ' Trova il path del provider di versione piu aggiornata
    driverPath = Me.GetDriverPath(Application.StartupPath + "\WindowsXP\optusb_SL.inf")
    ' Each probe runs only when the one before it found nothing, so an earlier INF in the list
    ' wins when several are installed.
    If (driverPath = "") Then
      driverPath = Me.GetDriverPath(Application.StartupPath + "\WindowsXP\optusb_XP.inf")
      If driverPath = "" Then
        driverPath = Me.GetDriverPath(Application.StartupPath + "\Windows Vista-7\optusb_SL.inf")
        If (driverPath = "") Then
          driverPath = Me.GetDriverPath(Application.StartupPath + "\Windows Vista-7\optusb_Vista.inf")
          If driverPath = "" Then
            driverPath = Me.GetDriverPath(Application.StartupPath + "\Usb1_64drivers\optusb_SL.inf")
          End If
        End If
      End If
    End If

    ' Chiama il metodo di disintallazione se il path è trovato
    If (driverPath <> "") Then
      err = Me.UninstallDriver(driverPath)
    Else
      System.Windows.Forms.MessageBox.Show("Can't find driver package.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      btnRemove.Enabled = False
      Exit Sub
    End If

    ' Gestisce il risultato della chiamata ad UninstallDriver
    If (err = ERROR_SUCCESS) Then
      System.Windows.Forms.MessageBox.Show("Driver uninstalled OK.", "Info", MessageBoxButtons.OK, MessageBoxIcon.Information)
    Else
      System.Windows.Forms.MessageBox.Show("Error installing driver." + vbCrLf + "Error code: " + Hex(err), "Warning", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End If
    ' The probe runs again here, so Remove stays enabled when another of the five packages is
    ' still installed.
    btnRemove.Enabled = PackagePresent()
  End Sub

  ''' <summary>
  ''' CheckOS must run before the PackagePresent check, because that check reads mOS.
  ''' </summary>
  Private Sub KeratronDriverInstall_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    CheckOS()
    Me.Text = "Quatenex 2000 S.p.A Keratron family driver installer (rel." + My.Application.Info.Version.ToString + ")"
    If (mOS <> EnumOS.Win_XP) Then
      btnRemove.Enabled = PackagePresent()
    Else
      btnRemove.Enabled = False
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Runs the same five-path probe as btnRemove_Click and reports whether any path was found. The
  ''' two lists must be kept in the same order.
  ''' </summary>
  Private Function PackagePresent() As Boolean
    Dim driverPath As String = String.Empty

    ' Trova il path del provider di versione piu aggiornata
    driverPath = Me.GetDriverPath(Application.StartupPath + "\WindowsXP\optusb_SL.inf")
    If (driverPath = "") Then
      driverPath = Me.GetDriverPath(Application.StartupPath + "\WindowsXP\optusb_XP.inf")
      If driverPath = "" Then
        driverPath = Me.GetDriverPath(Application.StartupPath + "\Windows Vista-7\optusb_SL.inf")
        If (driverPath = "") Then
          driverPath = Me.GetDriverPath(Application.StartupPath + "\Windows Vista-7\optusb_Vista.inf")
          If driverPath = "" Then
            driverPath = Me.GetDriverPath(Application.StartupPath + "\Usb1_64drivers\optusb_SL.inf")
          End If
        End If
      End If
    End If

    Return (driverPath <> "")
  End Function

  ''' <summary>
  ''' Clicking the picture, the shadow label or the serial box all select the device. Install is
  ''' enabled only when that device's serial box is not empty.
  ''' </summary>
  Private Sub pctBridge_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pctBridge.Click, lblShadowBridge.Click, txtSNBridge.Click
    Call Me.SelectDevice(EnumDevice.Bridge)
    Me.btnInstall.Enabled = (txtSNBridge.Text <> "")
  End Sub

  Private Sub pctDockingBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pctDockingBase.Click, lblShadowDockingBase.Click, txtSNDockingBase.Click
    Call Me.SelectDevice(EnumDevice.DockingBase)
    Me.btnInstall.Enabled = (txtSNDockingBase.Text <> "")
  End Sub

  Private Sub pctEpp2Usb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pctEpp2Usb.Click, lblShadowEpp2Usb.Click, txtSNEpp2Usb.Click
    Call Me.SelectDevice(EnumDevice.Epp2Usb)
    Me.btnInstall.Enabled = (txtSNEpp2Usb.Text <> "")
  End Sub

  ''' <summary>
  ''' Piccolo has no serial, so selecting it always enables Install.
  ''' </summary>
  Private Sub pctPiccolo_Click(sender As System.Object, e As System.EventArgs) Handles lblShadowPiccolo.Click, pctPiccolo.Click
    Call Me.SelectDevice(EnumDevice.Piccolo)
    Me.btnInstall.Enabled = True
  End Sub

  ''' <summary>
  ''' Upper-cases ASCII letters as they are typed, so that serial text parts compare in one case.
  ''' For example, 'x' (120) minus 32 gives 'X' (88). Other characters pass through unchanged.
  ''' </summary>
  Private Sub txtSerialNumber_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtSNBridge.KeyPress, txtSNDockingBase.KeyPress, txtSNEpp2Usb.KeyPress
    Dim k As Integer

    ' Gestisce l'input to upper case
    k = Asc(e.KeyChar)
    If k >= 97 AndAlso k <= 122 Then
      k -= (97 - 65)
      e.KeyChar = Chr(k)
    End If
  End Sub

  ''' <summary>
  ''' Uses the box that raised the event, even if another device is selected. Typing into any serial
  ''' box can therefore change Install's state.
  ''' </summary>
  Private Sub txtSerialNumber_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSNBridge.TextChanged, txtSNDockingBase.TextChanged, txtSNEpp2Usb.TextChanged
    Me.btnInstall.Enabled = (CType(sender, TextBox).Text <> "")
  End Sub

End Class
