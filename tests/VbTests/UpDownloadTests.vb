Imports System.Windows.Forms
Imports MIDETRA.DTM.PrivateFunctions
Imports MIDETRA.DTM.Device
Imports ESK4a_VB.ESK4a_PrivateFunctions

''' <summary>
''' Drives CUpDownloadDeviceData as the frame joins it: created by the frame from its parameter file,
''' shown in a window, talking to the device stand-in.
''' </summary>
Public Class UpDownloadTests
    Implements IDisposable

    ''' <summary>
    ''' Records each message text and answers OK instead of showing a box, so a test can run on
    ''' without input and compare Env.Messages afterwards, as WriteWithoutThePasswordParameterSaysSo
    ''' does.
    ''' </summary>
    Private Class RecordingEnvironment
        Inherits CAppEnvironment
        Public ReadOnly Messages As New List(Of String)

        Public Overrides Function ShowMessage(a_text As String, a_caption As String, a_buttons As MessageBoxButtons, a_icon As MessageBoxIcon, a_defaultButton As MessageBoxDefaultButton) As DialogResult
            Messages.Add(a_text)
            Return DialogResult.OK
        End Function
    End Class

    Private ReadOnly Folder As String = Path.GetDirectoryName(GetType(UpDownloadTests).Assembly.Location)
    ''' <summary>
    ''' A new folder for each test-class instance, which xUnit creates once per test, so edited
    ''' device memory and saved files never carry over between tests; Dispose deletes it with its
    ''' contents.
    ''' </summary>
    Private ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
    ''' <summary>
    ''' English is needed because the asserts compare English texts such as "2 differences".
    ''' </summary>
    Private ReadOnly Env As New RecordingEnvironment With {.Language = "en"}
    Private ReadOnly Window As New Form
    ''' <summary>
    ''' Set only by Show, so Find, Cell, Info and Click need Show to have run first.
    ''' </summary>
    Private Control As CUpDownloadDeviceData

    Public Sub New()
        Directory.CreateDirectory(Temp)
        Env.AppPath = Folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Window.Dispose()
        Directory.Delete(Temp, True)
    End Sub

    ''' <summary>
    ''' Shows the control with a device whose memory is Device.txt with the given lines changed.
    ''' </summary>
    Private Sub Start(ParamArray deviceChanges() As String)
        ' The device must be set before the factory runs, because CreateUpDownload hands Env, with
        ' its Communication, to the control.
        SetDevice(deviceChanges)
        Show(Frame.Program.CreateUpDownload(Env))
    End Sub

    Private Sub SetDevice(ParamArray deviceChanges() As String)
        Dim memory As List(Of String) = File.ReadAllLines(Path.Combine(Folder, "Device.txt")).ToList()
        For Each change As String In deviceChanges
            ' A change's key is its text before the first tab; every memory line with that key is
            ' dropped. A change with a tab then adds itself, so "STATUS1<tab>8" replaces the
            ' STATUS1 line, while a bare "TAG" only removes the TAG line.
            memory.RemoveAll(Function(line) line.Split(ControlChars.Tab)(0) = change.Split(ControlChars.Tab)(0))
            If change.Contains(ControlChars.Tab) Then memory.Add(change)
        Next
        ' The edited memory goes to Temp, so Device.txt beside the tests is never altered, and a
        ' new CHartDevice is built from it on each call.
        File.WriteAllLines(Path.Combine(Temp, "Device.txt"), memory)
        Env.Communication = New CHartDevice(Path.Combine(Temp, "Device.txt"))
    End Sub

    ''' <summary>
    ''' Shows the control created by its factory from the given lines of a parameter file.
    ''' </summary>
    Private Sub ShowArguments(lines As IEnumerable(Of String))
        ' This skips the frame's file reading, so a test can edit the parameter lines in memory
        ' first; the tests that call it run SetDevice beforehand to give Env a device.
        Show(CUpDownloadDeviceData.UpDownloadDeviceData(lines.Select(AddressOf Frame.Program.ParseArgument).ToArray(), Env))
    End Sub

    Private Function ParameterFile() As List(Of String)
        Return File.ReadAllLines(Path.Combine(Folder, "UpDownload.txt")).ToList()
    End Function

    Private Sub Show(upDownload As Object)
        ' The cast throws if the factory returns any other type, which fails the test at once.
        Control = DirectCast(upDownload, CUpDownloadDeviceData)
        Control.Dock = DockStyle.Fill
        Window.Controls.Add(Control)
        Window.Show()
        Pump()
    End Sub

    ''' <summary>
    ''' Lets the timers of the control and of the framework stand-in fire.
    ''' </summary>
    Private Shared Sub Pump()
        ' Without Application.Run there is no message loop, so 40 rounds of DoEvents with a 5 ms
        ' sleep, at least 200 ms, let timer ticks be handled on the test thread.
        For i As Integer = 1 To 40
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
    End Sub

    Private Function Find(Of T As Control)(name As String) As T
        ' Searches all nested controls; indexing the empty result throws, so an unknown name fails
        ' the test.
        Return DirectCast(Control.Controls.Find(name, True)(0), T)
    End Function

    Private Function Cell(column As Integer, row As Integer) As Control
        ' The tests use column 0 for the label text, 1 for the read control, 2 for the difference
        ' marker and 3 for the write control; an empty cell gives Nothing, as row 17 does.
        Return Find(Of TableLayoutPanel)("tlpUpDownload").GetControlFromPosition(column, row)
    End Function

    Private ReadOnly Property Info As String
        Get
            Return Find(Of TextBox)("txtLoadWriteInfo").Text
        End Get
    End Property

    Private Sub Click(button As String)
        ' PerformClick runs the handler synchronously; the Pump afterwards lets any timers it
        ' started fire.
        Find(Of Button)(button).PerformClick()
        Pump()
    End Sub

    ''' <summary>
    ''' Clicks the button and answers the file dialog that it opens with the path.
    ''' </summary>
    Private Sub ClickWithFile(button As String, fileName As String)
        ' The dialog blocks inside Click, but its own modal loop still delivers this timer's
        ' ticks. Every 50 ms a tick looks for an open form named DialogForm and stops the timer
        ' once it finds one, so the dialog is answered only once.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "DialogForm")
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   dialog.ActiveControl.Text = fileName
                                   Buttons(dialog).First(Function(b) b.Text.StartsWith("Save") OrElse b.Text.StartsWith("Open")).PerformClick()
                               End Sub
        timer.Start()
        Click(button)
        ' If no dialog ever opened, the timer is still running here, and disposing it stops
        ' further ticks.
        timer.Dispose()
    End Sub

    ''' <summary>
    ''' Walks the control tree depth first and yields every button at any depth, in control order.
    ''' </summary>
    Private Shared Iterator Function Buttons(parent As Control) As IEnumerable(Of Button)
        For Each child As Control In parent.Controls
            If TypeOf child Is Button Then Yield DirectCast(child, Button)
            For Each b As Button In Buttons(child)
                Yield b
            Next
        Next
    End Function

    ''' <summary>
    ''' Reads, saves, and loads the saved file with the given read-side values changed. A change
    ''' without a value cuts the line to its ID and label.
    ''' </summary>
    Private Sub ReadSaveAndLoad(ParamArray changes() As String)
        ' Read fills the read column, Save writes it out, the edited copy is loaded into the write
        ' column; with no changes the write column receives the read values unchanged.
        Click("btn_ReadFromDevice")
        Dim saved As String = Path.Combine(Temp, "saved.txt")
        ClickWithFile("btn_SaveToFile", saved)
        Dim lines() As String = File.ReadAllLines(saved)
        For Each change As String In changes
            Dim fields() As String = change.Split(ControlChars.Tab)
            ' Lines start with the ID and a tab; an ID missing from the file gives index -1, and
            ' the next line then throws.
            Dim index As Integer = Array.FindIndex(lines, Function(line) line.StartsWith(fields(0) & ControlChars.Tab))
            ' "R_UNIT<tab>33" turns "R_UNIT<tab>PV unit<tab>32<tab>degC" into
            ' "R_UNIT<tab><tab>33", with the label empty and the comment dropped, which Load still
            ' accepts; "R_DAMP" alone keeps only the ID and label, so the line has no value.
            lines(index) = If(fields.Length = 1, String.Join(ControlChars.Tab, lines(index).Split(ControlChars.Tab).Take(2)), String.Join(ControlChars.Tab, fields(0), "", fields(1)))
        Next
        File.WriteAllLines(Path.Combine(Temp, "edited.txt"), lines)
        ClickWithFile("btn_LoadFromFile", Path.Combine(Temp, "edited.txt"))
    End Sub

    Private Sub WriteAndWait()
        Find(Of Button)("btn_WriteToDevice").PerformClick()
        ' Twenty pumps give at least 4 s of message handling, so the write's timer-driven steps
        ' can finish before the asserts read Info.
        For i As Integer = 1 To 20
            Pump()
        Next
    End Sub

    <Fact>
    Public Sub RowsAreBuiltFromTheReadAndWriteArguments()
        ' No changes, so the device memory is Device.txt as it stands.
        Start()
        Dim readCtrl = DirectCast(Cell(1, 0), ParameterControl)
        Dim writeCtrl = DirectCast(Cell(3, 0), ParameterControl)
        Assert.Equal("PV unit", Cell(0, 0).Text)
        Assert.Equal("R_UNIT", readCtrl.ParameterId)
        Assert.Equal("W_UNIT", writeCtrl.ParameterId)
        ' The write control stays hidden until a Load fills it.
        Assert.False(writeCtrl.ItemVisible)
        Assert.Equal("R_TAG", DirectCast(Cell(1, 16), ParameterControl).ParameterId)
        Assert.Equal("W_TAG", DirectCast(Cell(3, 16), ParameterControl).ParameterId)
        ' Row 16 is the last row, so rows 0 to 16 make 17 rows; W_WP gets no control, since it
        ' only feeds the protection code.
        Assert.Null(Cell(1, 17))
        Assert.Empty(Control.Controls.Find("W_WP", True))
    End Sub

    <Fact>
    Public Sub ReadFillsTheReadColumnAndSaveWritesOneLineForEachVisibleReadRow()
        Start()
        Click("btn_ReadFromDevice")
        Assert.Equal("degC", DirectCast(Cell(1, 0), ParameterControl).Value)
        Assert.Equal("TT-101", DirectCast(Cell(1, 16), ParameterControl).Value)

        Dim saved As String = Path.Combine(Temp, "saved.txt")
        ClickWithFile("btn_SaveToFile", saved)
        Dim lines() As String = File.ReadAllLines(saved)
        Assert.Equal("ParameterID" & ControlChars.Tab & "LabelText" & ControlChars.Tab & "Value (used by Load from File!)" & ControlChars.Tab & "Comment (DisplayValue - not used by Load from File!)", lines(0))
        ' 18 lines are the header plus one line for each of the 17 read rows.
        Assert.Equal(18, lines.Length)
        ' The value column holds the raw 32 and the comment column holds the text degC that the
        ' read control shows.
        Assert.Equal("R_UNIT" & ControlChars.Tab & "PV unit" & ControlChars.Tab & "32" & ControlChars.Tab & "degC", lines(1))
    End Sub

    <Fact>
    Public Sub LoadFillsTheWriteColumnAndTheDiffButtonWalksTheDifferencesAround()
        Start()
        ' R_UNIT 33 shows as degF in the write column; the second change makes the second
        ' difference, which the Diff walk below finds in row 5.
        ReadSaveAndLoad("R_UNIT" & ControlChars.Tab & "33", "R_C1X2" & ControlChars.Tab & "40")
        Assert.Equal("degF", DirectCast(Cell(3, 0), ParameterControl).Value)
        Assert.True(DirectCast(Cell(3, 16), ParameterControl).ItemVisible)
        Assert.Equal("2 differences", Find(Of Label)("lbl_DiffInfo").Text)
        ' The marker image in column 2 flags row 0, which differs, and is absent on row 1, which
        ' matches.
        Assert.NotNull(DirectCast(Cell(2, 0), Label).Image)
        Assert.Null(DirectCast(Cell(2, 1), Label).Image)

        ' A row counts as selected when its marker label has the colour the Diff button gives it.
        Dim selected = Function(row As Integer) Cell(2, row).BackColor = Color.FromArgb(0, 93, 168)
        Click("btn_Diff")
        Assert.True(selected(0))
        Click("btn_Diff")
        Assert.True(selected(5))
        Assert.False(selected(0))
        ' With two differences, the third click wraps from row 5 back to row 0.
        Click("btn_Diff")
        Assert.True(selected(0))
    End Sub

    <Fact>
    Public Sub WriteRunsEveryStageAndAReadAfterItShowsTheWrittenValues()
        Start()
        ' After writing these three values, a fresh read returns them, so the read and write
        ' columns agree and no differences remain.
        ReadSaveAndLoad("R_DAMP" & ControlChars.Tab & "3.5", "R_C2Y3" & ControlChars.Tab & "90", "R_TAG" & ControlChars.Tab & "TT-202")
        WriteAndWait()
        Assert.Equal("The device configuration was transmitted successfully.", Info)

        Click("btn_ReadFromDevice")
        Assert.Equal("3.5", DirectCast(Cell(1, 1), ParameterControl).Value)
        Assert.Equal("90", DirectCast(Cell(1, 14), ParameterControl).Value)
        Assert.Equal("TT-202", DirectCast(Cell(1, 16), ParameterControl).Value)
        Assert.Equal("0 differences", Find(Of Label)("lbl_DiffInfo").Text)
    End Sub

    <Fact>
    Public Sub WriteDisablesTheProtectionWithTheCodesThatTheParameterFileGives()
        SetDevice()
        ' The two DefaultValues in the parameter file become 7 and secret; after the write,
        ' reading the WP and PW items from the device shows that it received exactly these values.
        ShowArguments(ParameterFile().Select(Function(line) line.Replace("DefaultValue=125;", "DefaultValue=7;").Replace("DefaultValue=DEVICE_PASSWORD_PLACEHOLDER;", "DefaultValue=secret;")))
        ReadSaveAndLoad()
        WriteAndWait()
        Dim codes() As IFunctionArgument = {New CFunctionArgument With {.CommunicationItem = "WP"}, New CFunctionArgument With {.CommunicationItem = "PW"}}
        Env.Communication.Read(codes)
        Assert.Equal({"7", "secret"}, codes.Select(Function(code) code.Value))
    End Sub

    <Fact>
    Public Sub WriteWithoutThePasswordParameterSaysSo()
        SetDevice()
        ' The line whose value field is W_PW now has W_NONE instead, so no argument carries W_PW
        ' and the write reports this through ShowMessage.
        ShowArguments(ParameterFile().Select(Function(line) If(line.StartsWith("W_PW;"), "W_NONE" & line.Substring(4), line)))
        ReadSaveAndLoad()
        WriteAndWait()
        Assert.Equal({"Parameters to disable protection not found!"}, Env.Messages)
    End Sub

    <Fact>
    Public Sub ALoadedLineWithoutAValueHidesItsWriteRow()
        Start()
        ReadSaveAndLoad("R_DAMP")
        ' Only the row whose loaded line lost its value is hidden; row 0 keeps its loaded write
        ' value visible.
        Assert.False(DirectCast(Cell(3, 1), ParameterControl).ItemVisible)
        Assert.True(DirectCast(Cell(3, 0), ParameterControl).ItemVisible)
    End Sub

    <Fact>
    Public Sub AnItemThatTheDeviceRefusesStopsTheWriteNamingThatParameter()
        ' Removing TAG from the memory makes the device reject that item, and Info names the Tag
        ' row in red.
        Start("TAG")
        ReadSaveAndLoad()
        WriteAndWait()
        Assert.StartsWith("Invalid selection (ResponseCode = 2) :" & Environment.NewLine & "Tag = """, Info)
        Assert.EndsWith("click to scroll it into view", Info)
        Assert.Equal(Color.Red, Find(Of TextBox)("txtLoadWriteInfo").ForeColor)
    End Sub

    <Fact>
    Public Sub ASetStatusBitGivesTheInvalidTableText()
        ' 8 is binary 1000, so only bit 3 is set, and Info reports it as Byte 1, Bit 3.
        Start("STATUS1" & ControlChars.Tab & "8")
        ReadSaveAndLoad()
        WriteAndWait()
        Assert.Equal("The device refuses the new linearization table:" & Environment.NewLine & "Byte 1, Bit 3: Linearization table not monotonic", Info)
    End Sub

    <Fact>
    Public Sub ALoadedValueThatTheCheckResetsShowsTheNotAcceptedText()
        Start()
        ReadSaveAndLoad("R_UNIT" & ControlChars.Tab & "99")
        Assert.Equal("Values not accepted:" & Environment.NewLine & "PV unit: 99 was not accepted and reset to degC", Info)
        ' The check puts W_UNIT back to the read value 32, whose text is degC.
        Assert.Equal("32", Control.FunctionArguments.First(Function(a) a.ID = "W_UNIT").Value)
    End Sub

    ''' <summary>
    ''' The frame's arguments with one read/write pair for each I/O module argument, 286 and 293,
    ''' added at the end of the read and of the write section so that the rows stay matched.
    ''' </summary>
    <Theory>
    <InlineData("3", "3", "I/O module = Not connected : connect the I/O module")>
    <InlineData("0", "3", "Second I/O module = Not connected : connect the I/O module")>
    <InlineData("0", "0", "")>
    Public Sub AnIOModuleArgumentAtThreeGivesTheConnectHintAfterRead(value286 As String, value293 As String, expected As String)
        ' Both device items read 0 in every case, so the hint depends only on the values of
        ' arguments 286 and 293 given in InlineData.
        SetDevice("IO1" & ControlChars.Tab & "0", "IO2" & ControlChars.Tab & "0")
        Dim lines As List(Of String) = ParameterFile()
        Dim states As String = ";RawDisplayList=0: Connected|3: Not connected"
        ' The read rows go just before the StartWriteDeviceConfigData line, which ends the read
        ' section; the write pair is appended at the end, so both sections keep the same row
        ' order.
        lines.InsertRange(lines.IndexOf("StartWriteDeviceConfigData"), {
            ";ID=R_IO1;Name=I/O module;DataSource=Device;CommunicationItem=IO1" & states,
            ";ID=R_IO2;Name=Second I/O module;DataSource=Device;CommunicationItem=IO2" & states})
        lines.Add(value286 & ";ID=286;Name=I/O module;CommunicationItem=IO1" & states)
        lines.Add(value293 & ";ID=293;Name=Second I/O module;CommunicationItem=IO2" & states)
        ShowArguments(lines)
        Click("btn_ReadFromDevice")
        ' When both values are 3, Info names only the first module; when neither is 3, it stays
        ' empty.
        Assert.Equal(expected, Info)
    End Sub

End Class
