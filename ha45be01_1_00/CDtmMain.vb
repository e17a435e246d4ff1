#Region "Imports"

Option Explicit On
Option Strict On

#End Region

Imports  DtmMainLib.DtmMain
Imports System.IO

<Runtime.InteropServices.ProgId("ha45be01_1_00.CDtmMain")> _
<Runtime.InteropServices.ComVisible(True)> _
<Microsoft.VisualBasic.ComClass("BAED81BD-293C-4ffd-8C2A-50C01F97BE21", "8685D478-63C4-4651-89A2-E82F4D104738", "C67D29C1-433D-41d9-A27E-6E57F24CDF29")> _
Public Class CDtmMain
    Inherits CDtmMainPrototypeHART


#Region "COM GUIDs"

    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "BAED81BD-293C-4ffd-8C2A-50C01F97BE21"
    Public Const InterfaceId As String = "8685D478-63C4-4651-89A2-E82F4D104738"
    Public Const EventsId As String = "C67D29C1-433D-41d9-A27E-6E57F24CDF29"
    ''' <summary>
    ''' Must stay equal to the ProgId attribute on the class.
    ''' </summary>
    Public Const ProgIdId As String = "ha45be01_1_00.CDtmMain"


#End Region


#Region "Constructor"
    Public Sub New()
        ' GetInstallationPath is Shared because instance members cannot be used while the base
        ' constructor call is being evaluated.
        MyBase.New(GetInstallationPath(), False)
    End Sub
#End Region

#Region "Properties"

    Private Shared Function GetInstallationPath() As String
        Dim asmBase As New System.Uri(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Assembly.CodeBase)
        Return Path.GetDirectoryName(asmBase.LocalPath)
    End Function

#End Region


#Region "Methods"

    ''' <summary>
    ''' Opens the About Dialog of this DTM
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub AboutDialog()
        MyBase.AboutDialog()
    End Sub

#End Region
End Class
