#Region "Imports"

Option Explicit On
Option Strict On

Imports System.Windows.Forms
Imports DtmMainLib.GUI
Imports MIDETRA.DTM.FDT.Runtime
Imports System.Reflection

#End Region

<Microsoft.VisualBasic.ComClass   ("EB1E98CC-5265-4fd9-9B35-28A4C7F82779", "1775A0E1-6D15-4b9a-8D45-83736F83D7DA", "D9BA1D5F-F1E0-40e8-80EC-E0F02FD9B041")> _
<Runtime.InteropServices.ComVisible(True)> _
<Runtime.InteropServices.ProgId("ha45be01_1_00.CDtmGUIControl")> _
Partial Public Class CDtmGUIControl
    Inherits CJaldetoActiveXInterface


#Region "COM GUIDs"

    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "EB1E98CC-5265-4fd9-9B35-28A4C7F82779"
    Public Const InterfaceId As String = "1775A0E1-6D15-4b9a-8D45-83736F83D7DA"
    Public Const EventsId As String = "D9BA1D5F-F1E0-40e8-80EC-E0F02FD9B041"
    ''' <summary>
    ''' ProgIdId must stay equal to the ProgId attribute on the class, since both name the same COM
    ''' registration.
    ''' </summary>
    Public Const ProgIdId As String = "ha45be01_1_00.CDtmGUIControl"


#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    Public ReadOnly Property AssemblyName() As String
        Get
            ' Returns the assembly's full display name, including version, culture and public key
            ' token, not just the simple name.
            Return Assembly.GetExecutingAssembly.ToString
        End Get
    End Property

#Region "VB COM GUID Methods"
    ' These methods manage non-creatable registration of the VB ActiveX Control.

    <Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal t As Type)
        ' Note: Execute Regasm with the professional version for 
        ' automatic GUID registration

        CRTRegisterServices.Register(t, CRTRegisterServices.RTCommProtocolId.RT_COMM_PROTOCOL_ID_HART)
    End Sub

    ''' <summary>
    ''' Called when the assembly is unregistered from COM; keep it in step with RegisterFunction.
    ''' </summary>
    <Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub UnregisterFunction(ByVal t As Type)
        CRTRegisterServices.Unregister(t)
    End Sub

#End Region

End Class
