''' <summary>
''' Does the FDT frame's part for the DTM, which the frame can't be had for: registers the DTM as
''' regasm would, creates CDtmMain and the GUI control listed for HART by their ProgIds and shows
''' the control with the up/download control inside, or, given a function name and its arguments,
''' calls that private function. The files beside it give the up/download control's arguments
''' (UpDownload.txt, one argument a line) and the device's memory (Device.txt).
''' </summary>
Public Module Program

    Private ReadOnly DtmAssembly As Assembly = GetType(ha45be01_1_00.CDtmMain).Assembly
    Private ReadOnly Folder As String = Path.GetDirectoryName(GetType(Program).Assembly.Location)

    <STAThread()>
    Public Sub Main(ByVal args() As String)
        CallComFunctions(GetType(ComRegisterFunctionAttribute))
        Try
            Dim dtm As Object = CreateObject("ha45be01_1_00.CDtmMain")
            Dim env As New CAppEnvironment With {.AppPath = dtm.InstallationPath, .Language = "en", .AppropriateGuiLabel = "ha45be01",
                                            .Communication = New CHartDevice(Path.Combine(Folder, "Device.txt"))}
            If args.Length > 0 Then
                CallFunction(args, env)
            Else
                ShowFrame(dtm, env)
            End If
        Finally
            CallComFunctions(GetType(ComUnregisterFunctionAttribute))
        End Try
    End Sub

    ''' <summary>
    ''' Calls each function of the DTM's classes that carries the attribute, with its class.
    ''' </summary>
    Public Sub CallComFunctions(ByVal attribute As Type)
        For Each t As Type In DtmAssembly.GetTypes()
            For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                If m.IsDefined(attribute, False) Then m.Invoke(Nothing, New Object() {t})
            Next
        Next
    End Sub

    ''' <summary>
    ''' The ProgId of the GUI control class that the catalogue lists for HART.
    ''' </summary>
    Public Function HartGuiProgId() As String
        Dim guiType As Type = CRTRegisterServices.Registered.First(Function(r) r.Value = CRTRegisterServices.RTCommProtocolId.RT_COMM_PROTOCOL_ID_HART).Key
        Return DirectCast(guiType.GetCustomAttributes(GetType(ProgIdAttribute), False)(0), ProgIdAttribute).Value
    End Function

    ''' <summary>
    ''' Creates the up/download control through its factory, as the framework does, with the
    ''' arguments of UpDownload.txt.
    ''' </summary>
    Public Function CreateUpDownload(ByVal env As IAppEnvironment) As Control
        Dim args() As IFunctionArgument = File.ReadAllLines(Path.Combine(Folder, "UpDownload.txt")).Select(AddressOf ParseArgument).ToArray()
        Return ESK4a_VB.ESK4a_PrivateFunctions.CUpDownloadDeviceData.UpDownloadDeviceData(args, env)
    End Function

    Private Sub ShowFrame(ByVal dtm As Object, ByVal env As IAppEnvironment)
        Dim gui As Object = CreateObject(HartGuiProgId())
        gui.Dock = DockStyle.Fill
        Dim upDownload As Control = CreateUpDownload(env)
        upDownload.Dock = DockStyle.Fill
        gui.Controls.Add(upDownload)
        Dim about As New Button With {.Text = "About", .Dock = DockStyle.Bottom}
        AddHandler about.Click, Sub() dtm.AboutDialog()
        Dim window As New Form With {.Text = gui.AssemblyName, .Width = 800, .Height = 600}
        window.Controls.Add(gui)
        window.Controls.Add(about)
        Application.Run(window)
    End Sub

    ''' <summary>
    ''' Calls the named private function with one argument for each text, then prints the return
    ''' value and each argument's Value and TreeItemFlags.
    ''' </summary>
    Private Sub CallFunction(ByVal args() As String, ByVal env As IAppEnvironment)
        Dim method As MethodInfo = If(GetType(ESK4a_PrivateFunctions.ESK4a_PrivateFunctions).GetMethod(args(0)), GetType(ESK4a_PrivateFunctions.ESK4A_UnitConversion).GetMethod(args(0)))
        Dim fargs() As IFunctionArgument = args.Skip(1).Select(AddressOf ParseArgument).ToArray()
        Console.WriteLine("Return: {0}", method.Invoke(Nothing, New Object() {fargs, env}))
        For i As Integer = 0 To fargs.Length - 1
            Console.WriteLine("a_args[{0}]: Value={1} TreeItemFlags={2}", i, fargs(i).Value, fargs(i).TreeItemFlags)
        Next
    End Sub

    ''' <summary>
    ''' Reads an argument in the compact form "value;Property=value;...", where Property is one of
    ''' CFunctionArgument's (ID, Name, DefaultValue, RawDisplayList with its entries split by "|",
    ''' TreeItemFlags, DataSource, ParameterFlags, Comment, CommunicationItem).
    ''' </summary>
    Public Function ParseArgument(ByVal text As String) As IFunctionArgument
        Dim parts() As String = text.Split(";"c)
        Dim arg As New CFunctionArgument With {.Value = parts(0)}
        For Each part As String In parts.Skip(1)
            Dim prop As PropertyInfo = GetType(CFunctionArgument).GetProperty(part.Substring(0, part.IndexOf("="c)))
            Dim value As String = part.Substring(part.IndexOf("="c) + 1)
            If prop.PropertyType Is GetType(String()) Then
                prop.SetValue(arg, value.Split("|"c))
            ElseIf prop.PropertyType.IsEnum Then
                prop.SetValue(arg, [Enum].Parse(prop.PropertyType, value))
            Else
                prop.SetValue(arg, value)
            End If
        Next
        Return arg
    End Function

End Module
