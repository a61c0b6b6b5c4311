Imports System.IO
Imports System.Reflection
Imports InstallerForm = ScoutDriverInstaller.ScoutDriverInstaller

''' <summary>
''' Drives the installer window as a user does, against a driver store of its own (SCOUT_DRIVER_STORE).
''' </summary>
Public Class InstallerTests
  Implements IDisposable

  Private Const USB2 As String = "Windows Vista-7\optusb_Vista.inf"
  ''' <summary>
  ''' A fresh, uniquely named folder under the temp path for each test instance; nothing here
  ''' creates it, so it exists only once a test or the installer makes it.
  ''' </summary>
  Private ReadOnly mStore As String = Path.Combine(Path.GetTempPath(), "DriverStore-" + Guid.NewGuid().ToString("N"))
  Private mForm As InstallerForm

  Public Sub New()
    ' Set in the constructor so it is already in place when Open creates the form; it is
    ' process-wide and is not restored afterwards.
    Environment.SetEnvironmentVariable("SCOUT_DRIVER_STORE", mStore)
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    If mForm IsNot Nothing Then mForm.Dispose()
    ' The recursive delete clears every package a test left in the store; the form is disposed
    ' first.
    If Directory.Exists(mStore) Then Directory.Delete(mStore, True)
  End Sub

  Private Shared ReadOnly Property USB1 As String
    Get
      ' On a 64-bit OS the USB1 package comes from Usb1_64drivers, otherwise from the same Windows
      ' Vista-7 folder as USB2.
      Return If(Environment.Is64BitOperatingSystem, "Usb1_64drivers\optusb_SL.inf", "Windows Vista-7\optusb_SL.inf")
    End Get
  End Property

  Private Shared Function Beside(ByVal inf As String) As String
    ' Backslashes become the platform separator so the same relative INF paths resolve under
    ' Application.StartupPath on any OS.
    Return Path.Combine(Application.StartupPath, inf.Replace("\"c, Path.DirectorySeparatorChar))
  End Function

  ''' <summary>Opens the window as the program's start does.</summary>
  Private Sub Open()
    mForm = New InstallerForm()
    mForm.Show()
    ' Lets pending window messages run before the test starts querying controls.
    Application.DoEvents()
  End Sub

  Private Function Find(ByVal name As String) As Control
    ' Searches nested containers too; an unknown name throws IndexOutOfRangeException from the
    ' empty result, which fails the test.
    Return mForm.Controls.Find(name, True)(0)
  End Function

  Private Sub ClickOn(ByVal name As String)
    ' OnClick is protected, so it is called through reflection; this raises Click on labels and
    ' picture boxes, which have no PerformClick.
    GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Find(name), {EventArgs.Empty})
  End Sub

  ''' <summary>Clicks a device's serial box and types into it, a WM_CHAR message a key.</summary>
  Private Sub TypeSerial(ByVal box As String, ByVal keys As String)
    Dim textBox As Control = Find(box)
    Dim wndProc As MethodInfo = GetType(TextBox).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
    ' The box is clicked first so its device becomes the chosen one, just as a user's click would
    ' choose it.
    ClickOn(box)
    For Each key As Char In keys
      ' Reading Handle creates the window if needed; each character goes in as its code in wParam,
      ' so the box's own key handling applies, such as the upper-casing checked in the
      ' highlighting test.
      wndProc.Invoke(textBox, {Message.Create(textBox.Handle, &H102, New IntPtr(AscW(key)), IntPtr.Zero)})
    Next
  End Sub

  ''' <summary>Clicks a button and returns the text of the message box it shows, which is closed.</summary>
  Private Function Answer(ByVal button As String) As String
    Dim text As String = Nothing
    ' The timer's Tick runs on the UI thread inside the modal loop that the message box starts, so
    ' it can find the box while PerformClick is still blocked.
    Dim timer As New Timer() With {.Interval = 50}
    AddHandler timer.Tick,
      Sub()
        For Each f As Form In Application.OpenForms
          If f.GetType().Name = "MessageBoxForm" Then
            text = CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
            ' Stopped before Close so a later tick cannot read a box that is already closing.
            timer.Stop()
            f.Close()
            Exit For
          End If
        Next
      End Sub
    timer.Start()
    Try
      ' Returns only after the box is closed; if no box appears, text stays Nothing.
      CType(Find(button), Button).PerformClick()
    Finally
      ' Disposed even when the click throws, so no timer keeps ticking into later tests.
      timer.Dispose()
    End Try
    Return text
  End Function

  ''' <summary>The source INFs, beside the program, whose packages the store holds.</summary>
  Private Function StorePackages() As List(Of String)
    ' Each stored file is compared by content with each of these five sources, and each match adds
    ' that source. A missing store gives an empty list, and the order follows GetFiles.
    Dim infs As String() = {"WindowsXP\optusb_SL.inf", "WindowsXP\optusb_XP.inf", "Windows Vista-7\optusb_SL.inf", USB2, "Usb1_64drivers\optusb_SL.inf"}
    Dim found As New List(Of String)
    If Directory.Exists(mStore) Then
      For Each stored As String In Directory.GetFiles(mStore)
        found.AddRange(infs.Where(Function(inf) File.ReadAllText(Beside(inf)) = File.ReadAllText(stored)))
      Next
    End If
    Return found
  End Function

  ''' <summary>
  ''' Resolves only where a libc exists; it is used to remove a folder whose name Mono treats as one
  ''' literal component.
  ''' </summary>
  <Runtime.InteropServices.DllImport("libc")>
  Private Shared Function rmdir(ByVal path As String) As Integer
  End Function

  Private Shared Function Resource(ByVal name As String) As Byte()
    ' Reads a byte-array resource from the installer's own assembly; a resource that is not a
    ' Byte() makes CType throw.
    Return CType(New Resources.ResourceManager("ScoutDriverInstaller.Resources", GetType(InstallerForm).Assembly).GetObject(name), Byte())
  End Function

  <Theory>
  <InlineData(False)>
  <InlineData(True)>
  Public Sub StartShowsReleaseAndEnablesRemoveOnlyWithAPackageInTheStore(ByVal packageInStore As Boolean)
    If packageInStore Then
      Directory.CreateDirectory(mStore)
      ' A copy of the USB2 source, so StorePackages would recognise it; the store exists before
      ' the form opens.
      File.Copy(Beside(USB2), Path.Combine(mStore, "oem0.inf"))
    End If
    Open()

    Assert.Contains("(rel." + GetType(InstallerForm).Assembly.GetName().Version.ToString() + ")", mForm.Text)
    Assert.False(Find("btnInstall").Enabled)
    Assert.Equal(packageInStore, Find("btnRemove").Enabled)
  End Sub

  <Fact>
  Public Sub ChoosingADeviceHighlightsItAndEnablesInstall()
    Dim bisque As Color = Color.Bisque
    Open()

    ' Choosing by picture highlights both the shadow label and the serial label, but Install waits
    ' for a serial.
    ClickOn("pctBridge")
    Assert.Equal(bisque, Find("lblShadowBridge").BackColor)
    Assert.Equal(bisque, Find("lblSNBridge").BackColor)
    Assert.False(Find("btnInstall").Enabled)

    TypeSerial("txtSNBridge", "470av")
    Assert.Equal("470AV", Find("txtSNBridge").Text)
    Assert.True(Find("btnInstall").Enabled)

    ClickOn("lblShadowPiccolo")
    Assert.Equal(bisque, Find("lblShadowPiccolo").BackColor)
    Assert.Equal(SystemColors.Control, Find("lblShadowBridge").BackColor)
    Assert.Equal(SystemColors.Control, Find("lblSNBridge").BackColor)
    Assert.True(Find("btnInstall").Enabled)

    ' Clicking the serial box also chooses its device; with that box empty, Install turns off
    ' again.
    ClickOn("txtSNDockingBase")
    Assert.Equal(bisque, Find("lblShadowDockingBase").BackColor)
    Assert.Equal(SystemColors.Control, Find("lblShadowPiccolo").BackColor)
    Assert.False(Find("btnInstall").Enabled)

    ClickOn("lblShadowEpp2Usb")
    Assert.Equal(bisque, Find("lblSNEpp2Usb").BackColor)
    Assert.Equal(SystemColors.Control, Find("lblSNDockingBase").BackColor)
  End Sub

  <Fact>
  Public Sub InstallPreinstallsThePackageAndWritesKerusbcyp()
    Dim kerusbcyp As String = Environment.GetFolderPath(Environment.SpecialFolder.System) + "\kerusbcyp.dll"
    ' Deleted first so the check below reads only what Install wrote.
    If File.Exists(kerusbcyp) Then File.Delete(kerusbcyp)
    Open()

    TypeSerial("txtSNBridge", "470AV")
    Assert.Equal("Driver installed OK.", Answer("btnInstall"))
    Assert.Equal({USB1}, StorePackages())
    Assert.Equal(Resource(If(Environment.Is64BitOperatingSystem, "kerusbcyp64", "kerusbcypALL")), File.ReadAllBytes(kerusbcyp))
    Assert.True(Find("btnRemove").Enabled)

    ' A second install of the same device leaves the store unchanged.
    Assert.Equal("Driver already present.", Answer("btnInstall"))
    Assert.Equal({USB1}, StorePackages())

    TypeSerial("txtSNDockingBase", "300AV")
    Assert.Equal("Driver installed OK.", Answer("btnInstall"))
    ' Both sides are sorted because StorePackages follows the order of the files in the store.
    Assert.Equal({USB1, USB2}.OrderBy(Function(inf) inf), StorePackages().OrderBy(Function(inf) inf))
    Assert.Equal(Resource("kerusbcypALL"), File.ReadAllBytes(kerusbcyp))
  End Sub

  <Theory>
  <InlineData("txtSNBridge", "470AV", True)>
  <InlineData("txtSNBridge", "471AV", False)>
  <InlineData("txtSNBridge", "500B", True)>
  <InlineData("txtSNDockingBase", "220AV", True)>
  <InlineData("txtSNDockingBase", "221AV", False)>
  <InlineData("txtSNEpp2Usb", "1070", True)>
  <InlineData("txtSNEpp2Usb", "1071", False)>
  <InlineData("pctPiccolo", "", False)>
  Public Sub TheSerialDecidesUsb1OrUsb2(ByVal device As String, ByVal serial As String, ByVal isUsb1 As Boolean)
    Open()
    ' An empty serial means clicking the device's picture instead, as Piccolo is chosen without
    ' typing.
    If serial = "" Then ClickOn(device) Else TypeSerial(device, serial)

    Assert.Equal("Driver installed OK.", Answer("btnInstall"))
    Assert.Equal({If(isUsb1, USB1, USB2)}, StorePackages())
  End Sub

  <Fact>
  Public Sub InstallReportsTheErrorCodeWhenThePackageIsMissing()
    Dim inf As String = Beside(USB2)
    ' Piccolo uses the USB2 package, so this source is moved away; Finally puts it back for other
    ' tests.
    File.Move(inf, inf + ".moved")
    Try
      Open()
      ClickOn("pctPiccolo")
      Assert.Equal("Error installing driver." + vbCrLf + "Error code: 2", Answer("btnInstall"))
      Assert.Empty(StorePackages())
      Assert.False(Find("btnRemove").Enabled)
    Finally
      File.Move(inf + ".moved", inf)
    End Try
  End Sub

  <Theory>
  <InlineData("A1")>
  <InlineData("99999999999")>
  Public Sub AnInvalidSerialIsReportedAndInstallsNothing(ByVal serial As String)
    Open()
    TypeSerial("txtSNBridge", serial)

    Assert.Equal("Invalid serial number.", Answer("btnInstall"))
    Assert.Empty(StorePackages())
  End Sub

  <Fact>
  Public Sub InstallOnWindowsXpCopiesTheDriversAndPreinstallsThem()
    Dim cwd As String = Environment.CurrentDirectory
    ' Off Windows, c:\keratron\drivers lies under the current folder, here the test's own store.
    Directory.CreateDirectory(mStore)
    ' The current directory is process-wide, so Finally restores it.
    Environment.CurrentDirectory = mStore
    Try
      Open()
      Dim os As FieldInfo = GetType(InstallerForm).GetField("mOS", BindingFlags.NonPublic Or BindingFlags.Instance)
      ' Sets the private mOS field by enum name after the form opens, forcing the XP path on any
      ' host; a missing name makes Enum.Parse throw.
      os.SetValue(mForm, [Enum].Parse(os.FieldType, "Win_XP"))
      ClickOn("pctPiccolo")

      Assert.Equal("Driver installed OK.", Answer("btnInstall"))
      Assert.Equal({"WindowsXP\optusb_XP.inf"}, StorePackages())
      Assert.False(Find("btnRemove").Enabled)
    Finally
      Environment.CurrentDirectory = cwd
      ' Mono makes "c:\keratron\drivers" one folder of that name, which its own Delete can't find.
      rmdir(Path.Combine(mStore, "c:\keratron\drivers"))
    End Try
  End Sub

  <Fact>
  Public Sub RemoveUninstallsPackagesInTheFormsOrder()
    Open()
    ' Epp2Usb 1070 installs the USB1 package and Piccolo installs USB2, so two packages are in the
    ' store before removal.
    TypeSerial("txtSNEpp2Usb", "1070")
    Answer("btnInstall")
    ClickOn("pctPiccolo")
    Answer("btnInstall")

    Assert.Equal("Driver uninstalled OK.", Answer("btnRemove"))
    ' The first removal leaves USB1 on a 64-bit OS and USB2 otherwise; the second removal empties
    ' the store and turns off Remove.
    Assert.Equal({If(Environment.Is64BitOperatingSystem, USB1, USB2)}, StorePackages())
    Assert.True(Find("btnRemove").Enabled)

    Assert.Equal("Driver uninstalled OK.", Answer("btnRemove"))
    Assert.Empty(StorePackages())
    Assert.False(Find("btnRemove").Enabled)
  End Sub
End Class
