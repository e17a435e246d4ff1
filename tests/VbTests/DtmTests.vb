''' <summary>
''' Checks the DTM's COM registration through Frame.Program.CallComFunctions: registering files
''' CDtmGUIControl under HART, where HartGuiProgId finds it, and unregistering removes it. Also
''' checks that CDtmMain created by its ProgId reports its assembly's folder as InstallationPath.
''' </summary>
Public Class DtmTests

    <Fact>
    Public Sub RegistrationPutsTheGuiControlUnderHartAndTakesItOut()
        Frame.Program.CallComFunctions(GetType(ComRegisterFunctionAttribute))
        Assert.Equal(CRTRegisterServices.RTCommProtocolId.RT_COMM_PROTOCOL_ID_HART, CRTRegisterServices.Registered(GetType(CDtmGUIControl)))
        Assert.Equal(CDtmGUIControl.ProgIdId, Frame.Program.HartGuiProgId())

        Frame.Program.CallComFunctions(GetType(ComUnregisterFunctionAttribute))
        Assert.False(CRTRegisterServices.Registered.ContainsKey(GetType(CDtmGUIControl)))
    End Sub

    <Fact>
    Public Sub CDtmMainByItsProgIdHandsOnTheFolderOfItsAssembly()
        Dim dtm As Object = CreateObject(CDtmMain.ProgIdId)
        Assert.IsType(Of CDtmMain)(dtm)
        Assert.Equal(Path.GetDirectoryName(GetType(CDtmMain).Assembly.Location), dtm.InstallationPath)
    End Sub

End Class
