Imports System.Windows.Forms.TableLayoutPanel
Imports MIDETRA.DTM
Imports MIDETRA.DTM.PrivateFunctions

Imports MIDETRA.DTM.PrivateFunctions.ParameterControl
Imports MIDETRA.DTM.GUI.Interface
Imports MIDETRA.DTM.GUI.ParameterControl

Public Class CUpDownloadDeviceData
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

#Region "Definition of enums for easy parameter reference"

    ''' <summary>
    ''' This enum specifies the Indexes for the Function Arguments
    ''' </summary>
    ''' <remarks></remarks>
    Enum funcArgGeneral
        ' external specified settings
        ''' <summary>
        ''' the tree with whom this Control is connected to
        ''' </summary>
        ''' <remarks></remarks>
        TreeID = 0
        ''' <summary>
        ''' the item which is selected in the tree
        ''' </summary>
        ''' <remarks></remarks>
        TreeItem
        ''' <summary>
        ''' this is the path, which is used for the load and save function
        ''' </summary>
        ''' <remarks></remarks>
        DefaultPath
        ' internal specified settings
        ''' <summary>
        ''' all parameters with whom this control adds a visibility flag to the label, to know, that KMT shows this parameter. 
        ''' Usually the visibility flag is not set to the labels
        ''' </summary>
        ''' <remarks></remarks>
        InvisibleArgsIDList
        ' Parameter ID's which are used in the program
        ''' <summary>
        ''' all parameters which are used by wirte
        ''' </summary>
        ''' <remarks></remarks>
        VisibleWriteArgsIDList ' List Of pararaeters, which are used for write (with which the data is converted to the tables)
        ''' <summary>
        ''' Parameter with the maximum curve points, which are allowed. So in this parameter is the information hidden, how much data is linked to the Function Arguments (maybe not all are linked and controlled by KMT)
        ''' </summary>
        ''' <remarks></remarks>
        MaxCurvePoints
        ''' <summary>
        ''' Parameter which shows, how many Curves are hidden after this Function Argument (maybe also not all are linked and controlled by KMT)
        ''' </summary>
        ''' <remarks></remarks>
        CountOfCurves
        ''' <summary>
        ''' Parameter which shows, which sub parameters of the Curves are hidden after this Function Argument (maybe also not all are linked and controlled by KMT)
        ''' </summary>
        ''' <remarks></remarks>
        CountCurveCoordinates
        ''' <summary>
        ''' Parameter which shows, write protect code
        ''' </summary>
        ''' <remarks></remarks>
        WriteProtectCodeWriteParamID
        ''' <summary>
        ''' Parameter which shows, password
        ''' </summary>
        ''' <remarks></remarks>
        PasswordWriteParamID
        ''' <summary>
        ''' Parameter which says, how many Linearisation Points the Device has. To know how many data has to be written in which row
        ''' </summary>
        ''' <remarks></remarks>
        NumberCalibPointsWriteParamID
        ''' <summary>
        ''' Parameter which says, how many Linearisation Points are already written from the device. To know to which linearisation points are now to write the points
        ''' </summary>
        ''' <remarks></remarks>
        FirstXValueIndexWriteParamID
        ''' <summary>
        ''' Pararmeter which contains the first determined calibration point value, remark is, that this value is in the wrong position in KMT. Here must a read data from the device happen to get the X Pos temp parameter for write especially for x1. when X2 is written to the device, then are both parameters readable.
        ''' </summary>
        ''' <remarks></remarks>
        LastCurveData
        ''' <summary>
        ''' This is a exchanged parameter, typically is a variable with the transmitter id and time in it
        ''' </summary>
        ''' <remarks></remarks>
        PathLoadFromFile
        ''' <summary>
        ''' byte 1 of the additional transmitter status
        ''' </summary>
        ''' <remarks></remarks>
        AdditionalTransmitterStatusByte1
        ''' <summary>
        ''' byte 2 of the additional transmitter status
        ''' </summary>
        ''' <remarks></remarks>
        AdditionalTransmitterStatusByte2
        ''' <summary>
        ''' byte 3 of the additional transmitter status
        ''' </summary>
        ''' <remarks></remarks>
        AdditionalTransmitterStatusByte3
    End Enum
    ''' <summary>
    ''' Stages run in this order: the click writes the protection parameters
    ''' (DisableKMTParamProtection), then the linearisation table (WriteCurveData), the end of the
    ''' table (WriteData), the general parameters (WriteEndCurveData), the remaining arguments
    ''' (WriteCalibData), and finally the status bytes are read (ReadAdditionalTransmitterStatus).
    ''' Each value names the stage whose completion is awaited, not the data just sent.
    ''' </summary>
    Enum pfcCommState
        None = 0
        DisableKMTParamProtection = 1
        WriteData = 2
        WriteCurveData = 3
        WriteEndCurveData = 4
        WriteCalibData = 5
        ReadAdditionalTransmitterStatus = 6
    End Enum

    ''' <summary>
    ''' defines the columns of the tablelayoutpanel
    ''' </summary>
    ''' <remarks></remarks>
    Enum tlpColumn
        Label = 0
        ReadData = 1
        DiffIcon = 2
        WriteData = 3
    End Enum

#End Region

#Region "Member variables"

    Private Const cDefaultRowHeight As Integer = 30
    Private Const cMaxOutputLines As Integer = 3
    Private ReadOnly cErrorTextColor As Color = Color.Red
    Private ReadOnly cSuccessTextColor As Color = Color.DarkGreen

    Private m_ComponentsInitialized As Boolean = False
    Private m_TreeID As String
    Private m_DefaultPathDeviceConfiguration As String = String.Empty

    Private m_StartReadDeviceConfigData As Integer = -1
    Private m_StartReadDeviceConfigCurve As Integer = -1
    Private m_StartWriteDeviceConfigData As Integer = -1
    Private m_StartWriteDeviceConfigCurve As Integer = -1

    Private m_MaxCurvePoints As Integer = -1
    Private m_CountOfCurves As Integer = -1
    Private m_CountOfCurveCoordinates As Integer = -1
    Private m_MaxCurvesData As Integer = -1

    Private m_ParFirstXValueID As String = String.Empty
    Private m_ParNumberCalibPointsID As String = String.Empty

    Private m_ReadRequested As Boolean = False
    Private m_PathLoadFromFile As String = String.Empty
    Private m_FilePrompt As String

    Private m_UpdatedExternalControl As Boolean = False
    Private m_IsLanguageSet As Boolean = False

    Private WithEvents m_RegionTimer As Timer

#End Region

    '''<summary>
    ''' Reserve memory for a new instance.
    ''' </summary>
    '''<param name="a_args">pf arguments</param>
    Public Shared Function UpDownloadDeviceData(ByVal a_args As MIDETRA.DTM.PrivateFunctions.IFunctionArgument(), ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment) _
                    As MIDETRA.DTM.PrivateFunctions.IExternGUIControl
        Return New CUpDownloadDeviceData(a_args, a_env)   ' reserve memory for this control
    End Function

    ''' <summary>
    '''  Generates a new instance of the ExternGUIControl
    ''' </summary>
    ''' <param name="a_args">the command arguments from PF file</param>
    ''' <param name="a_env">addition information to implement the connection with the environment</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        MyBase.New(a_args, a_env)

        Translator.AddDictionaryFile("PrFunc_ha45be01")
        ' Add calls for translator dictionary files here

        ' ****

        ' Add any initialization after the InitializeComponent() call.
        InitializeComponent() ' needed, because the class is derived from a control

        ' Set before the argument check, so that with one argument or fewer the control still
        ' counts as initialised, but shows an empty table.
        m_ComponentsInitialized = True

#Region "Set member variables corresponding to the arguments value in the actual .pf file."

        ' Note: you need to look at the definition of these arguments in the corresponding pf file. Due to position changes within the pf files, you should not read them out by index.
        If a_args.Length <= 1 Then Exit Sub

        ' First, set tree id and selected tree parameter which define the calling context (corresponding parameter names depend on pf file).
        m_TreeID = a_args(CInt(funcArgGeneral.TreeID)).Value

        ' Read information which is needed to initialize structure to create the right parameters for writing the device configuration
        m_MaxCurvePoints = FunctionArguments(CInt(funcArgGeneral.MaxCurvePoints)).IntValue
        ' These three values multiply to m_MaxCurvesData. For example, 10 points × 2 curves × 2
        ' coordinates give 40 curve arguments.
        m_CountOfCurves = FunctionArguments(CInt(funcArgGeneral.CountOfCurves)).IntValue
        m_CountOfCurveCoordinates = FunctionArguments(CInt(funcArgGeneral.CountCurveCoordinates)).IntValue
        ' read the maximum of points which are presently active (wthout visibility state)
        m_MaxCurvesData = (m_MaxCurvePoints * m_CountOfCurves * m_CountOfCurveCoordinates)
        ' read the Param ID's which are involved in write data
        m_ParFirstXValueID = FunctionArguments(CInt(funcArgGeneral.FirstXValueIndexWriteParamID)).Value
        m_ParNumberCalibPointsID = FunctionArguments(CInt(funcArgGeneral.NumberCalibPointsWriteParamID)).Value

        ' Read the paths, which should be used for load and save
        m_DefaultPathDeviceConfiguration = a_args(CInt(funcArgGeneral.DefaultPath)).Value

        ' Read the arguments to the read and write boundaries
        m_StartReadDeviceConfigData = Array.FindIndex(a_args, Function(arg) arg.Value = "StartReadDeviceConfigData")
        m_StartReadDeviceConfigCurve = Array.FindIndex(a_args, Function(arg) arg.Value = "StartReadDeviceConfigCurve")
        m_StartWriteDeviceConfigData = Array.FindIndex(a_args, Function(arg) arg.Value = "StartWriteDeviceConfigData")
        m_StartWriteDeviceConfigCurve = Array.FindIndex(a_args, Function(arg) arg.Value = "StartWriteDeviceConfigCurve")

#End Region

        DoubleBuffered = True

        ' Layout is suspended and the table hidden while rows are built, and restored at the end
        ' of the constructor.
        tlpUpDownload.SuspendLayout()
        tlpUpDownload.Visible = False

        ' Spaces are removed and empty entries dropped, so "12, 15,,20" becomes {"12", "15",
        ' "20"}.
        Dim strCheckIDList As String = a_args(CInt(funcArgGeneral.InvisibleArgsIDList)).Value.Replace(" ", "")
        Dim strCheckIDs As New List(Of String)(strCheckIDList.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))

        ' delete all existing rows
        tlpUpDownload.RowStyles.Clear()
        tlpUpDownload.RowCount = 0

        ' add all parameters up to the end of read parameter (here only a label for each parameter will be created)
        For index As Integer = (m_StartReadDeviceConfigData + 1) To (m_StartWriteDeviceConfigData - 1)
            ' The curve marker and the IDs from InvisibleArgsIDList get no row. A missing
            ' StartRead marker makes FindIndex return -1, and the loop then starts at argument 0.
            If index <> m_StartReadDeviceConfigCurve AndAlso Not strCheckIDs.Contains(a_args(index).ID) Then
                Dim paramCtrl As ParameterControl = CreateParameter(a_args(index), True, "SVU")
                ' Only read rows add a row style and raise RowCount. The write controls later fill
                ' the same rows.
                tlpUpDownload.RowStyles.Add(New RowStyle(Windows.Forms.SizeType.Absolute, cDefaultRowHeight))
                tlpUpDownload.Controls.Add(paramCtrl, CInt(tlpColumn.ReadData), tlpUpDownload.RowCount)
                Dim label = CreateLabel(a_args(index), True)
                tlpUpDownload.Controls.Add(label, CInt(tlpColumn.Label), tlpUpDownload.RowCount)
                ' update label text as the label.text property can be changed in ParameterControl 
                UpdateLabels(paramCtrl, label)
                Dim diffCtrl = CreateIconCtrl(True)
                tlpUpDownload.Controls.Add(diffCtrl, CInt(tlpColumn.DiffIcon), tlpUpDownload.RowCount)
                tlpUpDownload.RowCount += 1
            End If
        Next

        ' add all the other parameters which will only be used for writing (only create controls so far)
        Dim curRow As Integer = 0
        m_PathLoadFromFile = FunctionArguments(CInt(funcArgGeneral.PathLoadFromFile)).Value

        ' Write controls start hidden unless a loaded file path is already stored in the
        ' arguments.
        Dim vis As Boolean = Not String.IsNullOrEmpty(m_PathLoadFromFile)
        ' Write controls are placed by a running row counter, not by ID. The nth write argument
        ' lands beside the nth read argument, so the read and write sections of the pf file must
        ' list matching parameters in the same order with the same exclusions.
        For index As Integer = (m_StartWriteDeviceConfigData + 1) To (a_args.Length - 1)
            If index <> m_StartWriteDeviceConfigCurve AndAlso Not strCheckIDs.Contains(a_args(index).ID) Then
                Dim paramCtrl As ParameterControl = CreateParameter(a_args(index), vis, "SV")
                ' add the parameter into the list
                tlpUpDownload.Controls.Add(paramCtrl, CInt(tlpColumn.WriteData), curRow)
                curRow += 1
            End If
        Next

        SetLanguage(a_env.Language)

        tlpUpDownload.Visible = True
        tlpUpDownload.ResumeLayout()
    End Sub

    ''' <summary>
    ''' creates a parameter based on input arguments
    ''' </summary>
    ''' <param name="functionArgument"></param>
    ''' <param name="isVisible"></param>
    ''' <param name="elementLayout"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateParameter(ByVal functionArgument As IFunctionArgument, ByVal isVisible As Boolean, ByVal elementLayout As String) As ParameterControl
        Dim paramCtrl As New ParameterControl()

        With paramCtrl
            .ParameterId = functionArgument.ID
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Visible = isVisible
            .ElementLayout = elementLayout
            .LabelText = functionArgument.Name
            .Padding = New Windows.Forms.Padding(0, 1, 0, 0)
        End With

        Return paramCtrl
    End Function

    ''' <summary>
    ''' creates a label based on input arguments
    ''' </summary>
    ''' <param name="functionArgument"></param>
    ''' <param name="isVisible"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateLabel(ByVal functionArgument As IFunctionArgument, ByVal isVisible As Boolean) As Label
        Dim lbl As New Label()

        With lbl
            .Text = functionArgument.Name
            .Dock = DockStyle.Fill
            .Visible = isVisible
            .Margin = New Padding(2)
            .AutoSize = True
            .TextAlign = ContentAlignment.MiddleLeft
        End With

        Return lbl
    End Function

    ''' <summary>
    ''' creates an icon control based on input arguments
    ''' </summary>
    ''' <param name="isVisible"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CreateIconCtrl(ByVal isVisible As Boolean) As Control
        Dim iconCtrl As New Label()

        With iconCtrl
            .Dock = DockStyle.Fill
            .Visible = isVisible
            .Margin = New Padding(2)
            .AutoSize = True
            .Enabled = True
        End With

        Return iconCtrl
    End Function

    ''' <summary>
    ''' gets the control on a specific table positon
    ''' </summary>
    ''' <param name="aTableLayoutPanel"></param>
    ''' <param name="column"></param>
    ''' <param name="row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetControlFromTableLayoutPosition(aTableLayoutPanel As System.Windows.Forms.TableLayoutPanel, column As Integer, row As Integer) As Control

        ' Searches tlpUpDownload by each control's cell position and returns the first control in
        ' that cell, or Nothing.
        For Each ctrl As Control In tlpUpDownload.Controls
            Dim ctrlPos As TableLayoutPanelCellPosition = tlpUpDownload.GetCellPosition(ctrl)
            If column = ctrlPos.Column AndAlso row = ctrlPos.Row Then
                Return ctrl
            End If
        Next

        Return Nothing

    End Function

    Private Function GetParameterControlByFunctionArgument(aFunctionArg As IFunctionArgument, column As tlpColumn) As ParameterControl

        Dim UDControls(tlpUpDownload.Controls.Count - 1) As Control
        tlpUpDownload.Controls.CopyTo(UDControls, 0)

        Dim ctrlFound As Control = Nothing


        ' Returns the first ParameterControl with this ID in the given column. Duplicate IDs in
        ' one column resolve to the first in collection order.
        For Each ctrl As Control In UDControls
            ' goes through control collection and checks if control is ParameterControl and ParameterID matches
            If TypeOf ctrl Is ParameterControl AndAlso DirectCast(ctrl, ParameterControl).ParameterId = aFunctionArg.ID AndAlso tlpUpDownload.GetColumn(ctrl) = column Then
                ctrlFound = ctrl
                Exit For
            End If
        Next

        If ctrlFound IsNot Nothing AndAlso TypeOf ctrlFound Is ParameterControl Then
            Return DirectCast(ctrlFound, ParameterControl)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' sets the state of the buttons.
    ''' </summary>
    ''' <param name="currAction"></param>
    ''' <param name="isCommunicating"></param>
    ''' <remarks></remarks>
    Private Sub SetButtonState(currAction As TCurrentAction, isCommunicating As Boolean)
        ' Without a communication object only Save and Load stay usable.
        Dim communicationSetup As Boolean = (AppEnvironment.Communication IsNot Nothing) ' uses GUI which supports DTM active communication
        Dim NoParmMakes As Boolean = False

        If communicationSetup Then
            btn_ReadFromDevice.Enabled = Not (NoParmMakes Or isCommunicating)
            btn_SaveToFile.Enabled = Not (NoParmMakes Or isCommunicating)
            ' Write is only possible once a file has been loaded.
            btn_WriteToDevice.Enabled = (Not String.IsNullOrEmpty(m_PathLoadFromFile) AndAlso Not (NoParmMakes Or isCommunicating))
            btn_LoadFromFile.Enabled = Not (NoParmMakes Or isCommunicating)
        Else
            ' only load and save allowed
            btn_ReadFromDevice.Enabled = False
            btn_SaveToFile.Enabled = True
            btn_WriteToDevice.Enabled = False
            btn_LoadFromFile.Enabled = True
        End If

        ' The diff navigator is enabled only while at least one row differs.
        btn_Diff.Enabled = (m_DifferentRowList IsNot Nothing) AndAlso (m_DifferentRowList.Count > 0)
    End Sub
    ''' <summary>
    '''  Based on the parameter ID (item) check the corresponding Function Argument and return it
    ''' Remark: only the first entry is revealed if a parameter ID occurs multiple times
    ''' </summary>
    ''' <param name="argumentID">parameter ID (item)</param>
    ''' <returns>the parametercontrol for this argumentID or NULL</returns>
    ''' <remarks></remarks>
    Private Function GetFunctionArgument(ByVal argumentID As String) As IFunctionArgument
        ' Only the first argument with this ID is returned. Nothing means the ID is unknown.
        Dim findIndex As Integer = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = argumentID)

        If findIndex < 0 Then
            Return Nothing
        End If

        Return FunctionArguments(findIndex)
    End Function
    ''' <summary>
    '''  Based on the communication item check the corresponding Function Arguments and return it
    ''' </summary>
    ''' <param name="CommunicationItem">communication item</param>
    ''' <returns>All function arguments with the communication item</returns>
    ''' <remarks></remarks>
    Private Function GetFunctionArgumentByCommunicationItem(CommunicationItem As String, startIndex As Integer, count As Integer) As IFunctionArgument()
        ' Position is checked with IndexOf, so an argument reference that occurs twice counts at
        ' its first position. The range is [startIndex, startIndex + count).
        Dim findList() As IFunctionArgument = Array.FindAll(FunctionArguments, Function(arg) Array.IndexOf(FunctionArguments, arg) >= startIndex AndAlso Array.IndexOf(FunctionArguments, arg) < startIndex + count AndAlso arg.CommunicationItem = CommunicationItem)
        Return findList
    End Function

    ''' <summary>
    ''' update label text with respect to KMT Comment and GUI Help Text
    ''' </summary>
    ''' <param name="paramCtrl"></param>
    ''' <remarks></remarks>
    Private Sub UpdateLabels(ByVal paramCtrl As ParameterControl, ByVal row As Integer)

        ' exit if paramCtrl is NULL
        If paramCtrl Is Nothing Then
            Return
        End If

        ' exit if label not found
        Dim lbl As Control = GetControlFromTableLayoutPosition(tlpUpDownload, CInt(tlpColumn.Label), row)
        If lbl Is Nothing Then Return

        ' The label column of the same row must already exist, otherwise the method returns before
        ' this line.
        lbl.Text = paramCtrl.LabelText

        ' get KMT comment to check whether to overwrite GUI help text or not
        Dim argument As IFunctionArgument = GetFunctionArgument(paramCtrl.ParameterId) ' get KMT comment
        If argument Is Nothing Then Return
        Dim kmtComment As String = argument.Comment
        If String.IsNullOrEmpty(kmtComment) Then Return
        ' A help text "Sensor A Damping" with the comment "Damping" and the label "Damping time"
        ' gives "Sensor A Damping time". No prefix is added when the help text is empty or equals
        ' the comment.
        Dim guiHelpText As String = paramCtrl.HelpText ' get gui text

        ' check if gui and kmt text are different 
        If Not String.IsNullOrEmpty(guiHelpText) AndAlso Not guiHelpText.Equals(kmtComment) Then
            ' kmt text is also available as prefix for gui text
            lbl.Text = guiHelpText.Replace(kmtComment, String.Empty).Trim + " " + lbl.Text        ' remove kmt text from gui text and add prefix
        End If
    End Sub

    ''' <summary>
    ''' update label text with respect to KMT Comment and GUI Help Text
    ''' </summary>
    ''' <param name="paramCtrl"></param>
    ''' <remarks></remarks>
    Private Sub UpdateLabels(ByVal paramCtrl As ParameterControl, ByVal lblCtrl As Control)

        ' exit if paramCtrl is NULL
        If paramCtrl Is Nothing Then
            Return
        End If

        ' Same rules as the row-based overload, but the label is passed directly, because during
        ' construction it may not yet be findable by position.
        lblCtrl.Text = paramCtrl.LabelText

        ' get KMT comment to check whether to overwrite GUI help text or not
        Dim argument As IFunctionArgument = GetFunctionArgument(paramCtrl.ParameterId) ' get KMT comment
        If argument Is Nothing Then Return
        Dim kmtComment As String = argument.Comment
        If String.IsNullOrEmpty(kmtComment) Then Return
        Dim guiHelpText As String = paramCtrl.HelpText ' get gui text

        ' check if gui and kmt text are different 
        If Not String.IsNullOrEmpty(guiHelpText) AndAlso Not guiHelpText.Equals(kmtComment) Then
            ' kmt text is also available as prefix for gui text
            lblCtrl.Text = guiHelpText.Replace(kmtComment, String.Empty).Trim + " " + lblCtrl.Text        ' remove kmt text from gui text and add prefix
        End If

    End Sub

    ''' <summary>
    ''' This function is used to update the layout to the other panel
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateExternalControl(ByVal currAction As TCurrentAction)
        ' region visible
        If m_RegionTimer IsNot Nothing Then
            ' Updates are skipped while m_RegionTimer exists, i.e. from the moment the control
            ' becomes visible until the first timer tick.
            Return
        End If

        Try

            CGUIHelpers.SuspendDrawing(tlpUpDownload)

            ' Diff markers are cleared first, so only differences found in this pass remain.
            ResetDiffState(True)

            Dim updctrl As ParameterControl
            Dim visctrlUpdate As IParameterControl
            For Each ctrl As Control In tlpUpDownload.Controls
                If TypeOf ctrl Is ParameterControl Then
                    Dim ctrlPos As TableLayoutPanelCellPosition = tlpUpDownload.GetCellPosition(ctrl)
                    If ctrlPos.Column = CInt(tlpColumn.ReadData) Then
                        updctrl = DirectCast(ctrl, ParameterControl)
                        visctrlUpdate = updctrl
                        UpdateLabels(updctrl, ctrlPos.Row)

                        ' Comparison needs a loaded file. Without one, no row is marked.
                        If Not String.IsNullOrEmpty(m_PathLoadFromFile) Then
                            Dim visctrl As Control = tlpUpDownload.GetControlFromPosition(CInt(tlpColumn.WriteData), ctrlPos.Row)

                            If visctrl IsNot Nothing AndAlso TypeOf visctrl Is ParameterControl Then

                                Dim visparamctrl As ParameterControl = DirectCast(visctrl, ParameterControl)
                                Dim visctrlUpdateSource As IParameterControl = visparamctrl
                                ' if both visible, do the diff check
                                If visctrlUpdateSource.ItemVisible AndAlso visctrlUpdate.ItemVisible Then
                                    ' An argument whose DisplayValue is "#NDEF#" is shown with the
                                    ' NotDef style. It is still compared.
                                    Dim Arg As IFunctionArgument = GetFunctionArgument(visparamctrl.ParameterId)
                                    If Arg IsNot Nothing AndAlso Arg.DisplayValue = "#NDEF#" Then
                                        visctrlUpdateSource.ParameterStyle = ParamStyle.NotDef
                                    End If
                                    'interpreted values arent equal -> diff
                                    If updctrl.Value <> visparamctrl.Value Then
                                        ' Differences are judged on the control Value of both
                                        ' columns.
                                        SetDiffState(ctrlPos.Row)
                                    End If
                                ElseIf visctrlUpdateSource.ItemVisible <> visctrlUpdate.ItemVisible Then
                                    ' A row visible on only one side also counts as a difference.
                                    SetDiffState(ctrlPos.Row)
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' A finished Read action ends the pending read, which re-enables the buttons below.
            If currAction = TCurrentAction.Read Then
                m_ReadRequested = False
            End If

            ' update the text which shows the count of differences
            SetDiffInfoText()

            ' update button state
            SetButtonState(currAction, m_ReadRequested Or (m_CommState <> pfcCommState.None))

            OutputParameterCheck()

        Catch ex As Exception
            Dim Label As String = AppEnvironment.AppropriateGuiLabel
            Dim Icon As MessageBoxIcon = MessageBoxIcon.Asterisk
            Dim Msgs As String = "Exception occured in " & ControlChars.NewLine & _
                                    "Assembly: " & System.Reflection.Assembly.GetExecutingAssembly.ToString & ControlChars.NewLine & _
                                    "Function: " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & _
                                    System.Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.NewLine & _
                                    "Exception Source: " & ex.Source & ControlChars.NewLine & _
                                    "Exception Message: " & ex.Message
            AppEnvironment.ShowMessage(Msgs, Label, MessageBoxButtons.OK, Icon, MessageBoxDefaultButton.Button1)

        Finally
            ' set to not updating
            m_UpdatedExternalControl = True
            ' The flag is set and drawing resumed even if the update threw.
            CGUIHelpers.ResumeDrawing(tlpUpDownload)
        End Try

    End Sub

    ''' <summary>
    ''' Gets the calculated box height
    ''' </summary>
    ''' <param name="textBox">the textbox of which the height need to be calculated</param>
    ''' <param name="maxOutputLines">the maximum number of lines which are displayed</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTextBoxHeight(ByVal textBox As TextBox, ByVal maxOutputLines As Integer) As Integer
        With textBox
            Dim borderHeight As Integer = 0

            Select Case .BorderStyle
                Case BorderStyle.None
                    borderHeight = SystemInformation.BorderSize.Height
                Case BorderStyle.FixedSingle
                    borderHeight = SystemInformation.BorderSize.Height + 1
                Case BorderStyle.Fixed3D
                    borderHeight = SystemInformation.Border3DSize.Height
            End Select
            Dim textHeight = TextRenderer.MeasureText(.Text, .Font).Height

            ' lineCnt counts displayed lines including wrapping. Lines.Length counts hard lines
            ' only. The ratio spreads the measured height over the hard lines.
            Dim lineCnt = .GetLineFromCharIndex(.TextLength) + 1

            If .Lines.Length > 0 Then
                If (lineCnt <= cMaxOutputLines) Then
                    ' For example, 3 lines measured at 39 px high with a FixedSingle border of 2
                    ' px give 39 / 3 × 3 + 4 = 43 px. More than cMaxOutputLines lines are capped
                    ' at maxOutputLines lines.
                    Return CInt(textHeight / .Lines.Length * lineCnt + borderHeight * 2)
                Else
                    Return CInt(textHeight / .Lines.Length * maxOutputLines + borderHeight * 2)
                End If
            End If

            ' Empty text keeps the current height.
            Return .Height
        End With
    End Function

    Private Sub OutputLoadWriteInfo(ByVal outputText As String, Optional ByVal textColor As Color = Nothing)
        With txtLoadWriteInfo
            ' An omitted colour arrives as Color.Empty and keeps the current colour.
            If Not textColor.IsEmpty Then
                .ForeColor = textColor
            End If
            .AppendText(If(String.IsNullOrEmpty(.Text), outputText, Environment.NewLine & outputText))
            .Visible = True
            .Height = GetTextBoxHeight(txtLoadWriteInfo, cMaxOutputLines)
        End With
    End Sub

    Private Function GetTableLayoutLabel(ByVal a_Arg As IFunctionArgument, ByVal a_TlpColum As tlpColumn) As String
        Dim TextOutput As String = a_Arg.Name

        Dim pc = GetParameterControlByFunctionArgument(a_Arg, a_TlpColum)
        If pc IsNot Nothing Then
            Dim row As Integer = tlpUpDownload.GetRow(pc)
            If row >= 0 Then
                TextOutput = tlpUpDownload.GetControlFromPosition(CInt(tlpColumn.Label), row).Text
            End If
        End If

        Return TextOutput
    End Function

    Private Sub OutputParameterCheck()
        Dim TextOutput As String = String.Empty
        ' The argument "286" is checked first. "293" is only checked when "286" does not have
        ' value "3". At most one line is produced.
        Dim arg As IFunctionArgument = GetFunctionArgument("286")
        If arg IsNot Nothing AndAlso arg.Value = "3" Then
            TextOutput = GetTableLayoutLabel(arg, tlpColumn.WriteData) & " = " & arg.DisplayValue & " : "
        Else
            arg = GetFunctionArgument("293")
            If arg IsNot Nothing AndAlso arg.Value = "3" Then
                TextOutput = GetTableLayoutLabel(arg, tlpColumn.WriteData) & " = " & arg.DisplayValue & " : "
            End If
        End If

        If Not String.IsNullOrEmpty(TextOutput) Then
            TextOutput = TextOutput & GetTranslatorEntry("msg_Connect_IO_Modul")
        End If

        If Not String.IsNullOrEmpty(TextOutput) Then
            With txtLoadWriteInfo
                ' Nothing is added if the text is already there, or if a final success or error
                ' result is showing, so such a result is not overwritten.
                If .Text.Contains(TextOutput) Or .ForeColor = cSuccessTextColor Or .ForeColor = cErrorTextColor Then
                    Return
                End If

                ' The message is placed above existing text, not appended.
                .Text = If(String.IsNullOrEmpty(.Text), TextOutput, TextOutput & Environment.NewLine & .Text)

                .Height = GetTextBoxHeight(txtLoadWriteInfo, cMaxOutputLines)
                .Visible = True
            End With
        End If
    End Sub

    Private Sub OutputAcceptError(ByVal a_parameters() As IFunctionArgument)
        Dim IsNotAccepted As Boolean = False

        Dim UserArg As IFunctionArgument
        Dim textOutput As String = String.Empty

        ' Each incoming value is compared with the value now held by the matching argument. Any
        ' mismatch is listed as reset to the current value.
        For Each TempArgument In a_parameters
            If Not String.IsNullOrEmpty(TempArgument.ID) Then
                UserArg = GetFunctionArgument(TempArgument.ID)
                If UserArg IsNot Nothing Then
                    If Not TempArgument.Value = UserArg.Value Then
                        textOutput = textOutput & Environment.NewLine & String.Format(GetTranslatorEntry("msg_ValueWasResetTo"), UserArg.Name, UserArg.Value, TempArgument.DisplayValue)
                    End If
                End If
            End If
        Next

        ' Set when at least one value differs. Only then is the text box replaced.
        IsNotAccepted = Not String.IsNullOrEmpty(textOutput)

        ' if not accepted add the header tensts
        If IsNotAccepted Then
            textOutput = GetTranslatorEntry("msg_NotAcceptedValues") & textOutput
        End If

        ' output the text
        If IsNotAccepted Then
            With txtLoadWriteInfo
                .Text = textOutput
                .Height = GetTextBoxHeight(txtLoadWriteInfo, cMaxOutputLines)
                .Visible = True
            End With
        End If


    End Sub

    Private Sub OutputWriteError(ByVal a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs)
        Dim TextOutput As String = String.Empty
        Dim Information As New List(Of String)()
        Dim ResponseCode() As Integer
        ResponseCode = a_args.ResponseCode()
        ' Response codes are joined with commas, e.g. "ResponseCode = 5,2".
        If ResponseCode.Length > 0 Then
            TextOutput = "ResponseCode = " & ResponseCode(0).ToString()
            For i = 1 To ResponseCode.Length - 1
                TextOutput = TextOutput & "," & ResponseCode(i).ToString()
            Next
            Information.Add(TextOutput)
        End If

        If Not (a_args.DeviceStatus = 0) Then
            Information.Add("DeviceStatus = " & a_args.DeviceStatus.ToString())
        End If

        If Not (a_args.CommunicationStatus = 0) Then
            Information.Add("CommunicationStatus = " & a_args.CommunicationStatus.ToString())
        End If

        ' Device and communication status appear only inside this form, after the response code
        ' text.
        If Not String.IsNullOrEmpty(a_args.ResponseCodeText) Then
            TextOutput = a_args.ResponseCodeText & " (" & String.Join(" ; ", Information.ToArray) & ")"
        End If

        ' Only arguments from the write section whose communication item matches are considered.
        Dim Parameters As IFunctionArgument() = GetFunctionArgumentByCommunicationItem(a_args.Item(), m_StartWriteDeviceConfigData, FunctionArguments.Length - m_StartWriteDeviceConfigData)
        If Parameters.Length >= 1 Then
            TextOutput = TextOutput & " :"

            For Each Parameter As IFunctionArgument In Parameters
                Dim ParamCtrl As ParameterControl = GetParameterControlByFunctionArgument(Parameter, tlpColumn.WriteData)
                If ParamCtrl IsNot Nothing Then
                    ' m_ErrRow drives the red frame in tlpUpDownload_CellPaint and the scroll
                    ' target of txtLoadWriteInfo_Click.
                    m_ErrRow = tlpUpDownload.GetRow(ParamCtrl)
                End If
                If m_ErrRow > -1 Then
                    TextOutput = TextOutput & Environment.NewLine & String.Format("{0} = ""{1}""", Parameter.Name, Parameter.DisplayValue)

                    tlpUpDownload.Refresh()

                Else
                    TextOutput = TextOutput & Environment.NewLine & String.Format("{0}", Parameter.Name)
                End If
                ' Only the first matching parameter is reported.
                Exit For
            Next
        End If


        With txtLoadWriteInfo
            .ForeColor = cErrorTextColor
            .Text = TextOutput
            If m_ErrRow > -1 Then
                .Text &= "   - " & GetTranslatorEntry("msg_ClickToScrollInotView")
            End If
            .Height = GetTextBoxHeight(txtLoadWriteInfo, cMaxOutputLines)
            .Visible = True
        End With

    End Sub

    ''' <summary>
    ''' Resets the Load and Write Output and the Diff icons
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetLoadWriteInfo()
        ' Reset the txtLoadWrite
        With txtLoadWriteInfo
            ' Restoring the parent colour also clears the success and error marker checked by
            ' OutputParameterCheck.
            .ForeColor = If(Me.Parent IsNot Nothing, Me.Parent.ForeColor, Me.ForeColor)
            .Text = String.Empty
            .Visible = False
        End With

        ' The refresh removes the red frame from the previous error row.
        If m_ErrRow > -1 Then
            m_ErrRow = -1
            tlpUpDownload.Refresh()
        End If

    End Sub

    Private Sub ResetSelectedDiffIcon()
        ' Only the currently highlighted diff icon gets its background reset.
        If m_DifferentRowPos > -1 Then
            Dim ctrl As Control = tlpUpDownload.GetControlFromPosition(CInt(tlpColumn.DiffIcon), m_DifferentRowPos)
            If TypeOf (ctrl) Is Label Then
                ctrl.BackColor = System.Windows.Forms.Control.DefaultBackColor
            End If
        End If
    End Sub

    Private Sub SetDiffState(ByVal row As Integer)
        Dim diffIconCtrl As Control = tlpUpDownload.GetControlFromPosition(CInt(tlpColumn.DiffIcon), row)
        If diffIconCtrl Is Nothing Then
            Return
        End If

        DirectCast(diffIconCtrl, Windows.Forms.Label).Image = btn_Diff.Image

        ' A row is added only once. The list order is the order in which rows were found, which is
        ' also the order used by btn_Diff_Click.
        If Not m_DifferentRowList.Contains(row) Then
            m_DifferentRowList.Add(row)

            ttUpDownLoad.SetToolTip(diffIconCtrl, String.Format(GetTranslatorEntry("lbl_DiffInfo_ToolTip"), lbl_ReadSaveHeader.Text, lbl_WriteLoadHeader.Text))
        End If
    End Sub

    Private Sub ResetDiffState(ByVal resetDiffInfoText As Boolean)
        ResetSelectedDiffIcon()

        ' Every row in the list must still have a Label in the diff column, because DirectCast
        ' throws otherwise.
        For Each row In m_DifferentRowList
            Dim diffIconCtrl As Control = tlpUpDownload.GetControlFromPosition(CInt(tlpColumn.DiffIcon), row)
            DirectCast(diffIconCtrl, Windows.Forms.Label).Image = Nothing
            ttUpDownLoad.SetToolTip(diffIconCtrl, "")
        Next

        m_DifferentRowList.Clear()

        If resetDiffInfoText Then
            SetDiffInfoText()
        End If
    End Sub

    Private Sub SetDiffInfoText()
        ' Example text: "3 " followed by the translated differences text.
        lbl_DiffInfo.Text = String.Format("{0} {1}", m_DifferentRowList.Count.ToString, GetTranslatorEntry("lbl_DiffInfo_Text"))
    End Sub

    Private Sub TableScrollIntoView(ByVal actCtrl As Control)
        If actCtrl Is Nothing Then
            Return
        End If

        ' Keeps 3 px between the scrolled-to control and the panel edge.
        Dim ScrollMargin As Integer = 3
        pnlScroll.SetAutoScrollMargin(0, ScrollMargin)
        pnlScroll.ScrollControlIntoView(actCtrl)
    End Sub

    Private Function GetTranslatorEntry(ByVal a_key As String) As String
        Dim entry As String = Translator.GetEntry(a_key)
        If Not String.IsNullOrEmpty(entry) Then
            Return entry
        Else
            ' A missing key is shown as "?" plus the key, so untranslated texts stay visible.
            Return "?" & a_key
        End If
    End Function

    Private Function IsBitSet(ByVal b As Byte, ByVal pos As Integer) As Boolean
        ' For example, b = 24 and pos = 3 give 24 And 8 = 8, so the result is True.
        Return (b And (1 << pos)) <> 0
    End Function

#Region "Standard Gui Event Communication region"

    ' ***** Standard Gui Event Communication region *****
    ' ***** don't change *****
    ' overload method to react on 'tabulator press' event
    ' see inherited method for more information
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)

        MyBase.OnVisibleChanged(e)   ' let base class manage this event

        ' check for the corresponding DTM region name and make region visible
        If Visible Then
            ' The update runs before the timer is created. Updates that arrive before the first
            ' tick are then skipped.
            UpdateExternalControl(AppEnvironment.CurrentAction)

            ' update after control will be visible
            m_RegionTimer = New Timer
            ' Fires once, on the next message loop pass. The tick handler disposes the timer.
            m_RegionTimer.Interval = 1
            m_RegionTimer.Start()
        End If
    End Sub

    'overload method to change parent font setting to if changed (by clicking on tab control)
    Protected Overrides Sub OnParentFontChanged(ByVal e As System.EventArgs)
        MyBase.OnParentFontChanged(e)   ' let base class manage this event
        Dim ctrlFont As Font = Font
        If Parent IsNot Nothing Then
            ctrlFont = Parent.Font
        End If

        ' make some controls visible with parent font setting
        lblTitle.Font = New Font(ctrlFont, System.Drawing.FontStyle.Bold)
        lbl_WriteLoadHeader.Font = New Font(ctrlFont, System.Drawing.FontStyle.Bold)
        lbl_ReadSaveHeader.Font = New Font(ctrlFont, System.Drawing.FontStyle.Bold)
        txtLoadWriteInfo.Font = ctrlFont

    End Sub

    ''' <summary>
    ''' don't change the selected data here. The selected data in the list and some other depended data is set from the calling application.
    ''' This method could only perform read actions from the data to store them in the member variables, on internal constant data or make something in the GUI based on the new settings.
    '''   For instance the GUI string members.
    ''' </summary>
    Public Overrides Sub SetLanguage(ByVal a_strLanguage As String)
        ' Called if base administration already translated the messages and other strings.
        ' Here you have to deal with texts which are stored in your GUI control.
        ' You also could use the function 'FunctionArguments' to get the names and values depending of the actual language.
        ' Calling GetTranslatorEntry() for strings which are configured by context menu don't work. They don't know anything about the context menu. It must be done with FunctionArguments values.

        MyBase.SetLanguage(a_strLanguage)

        ' SetLanguage can be called by the base class before InitializeComponent has created the
        ' controls.
        If Not m_ComponentsInitialized Then Exit Sub
        ' clean out previous pending write and read messages
        ResetLoadWriteInfo()

        ' Define all strings which were displayed in control. All old strings will be removed.

        lblTitle.Text = FunctionArguments(CInt(funcArgGeneral.TreeItem)).Name

        btn_ReadFromDevice.Text = GetTranslatorEntry("btn_ReadFromDevice_Text")
        btn_SaveToFile.Text = GetTranslatorEntry("btn_SaveToFile_Text")
        btn_WriteToDevice.Text = GetTranslatorEntry("btn_WriteToDevice_Text")
        btn_LoadFromFile.Text = GetTranslatorEntry("btn_LoadFromFile_Text")

        m_FilePrompt = GetTranslatorEntry("lbl_FilePrompt_Text") & Space(3)

        ' The Tag holds the last saved file name or save error. An empty string avoids calling
        ' ToString on Nothing.
        If lbl_ReadSaveTitle.Tag Is Nothing Then
            lbl_ReadSaveTitle.Tag = ""
        End If

        lbl_ReadSaveTitle.Text = m_FilePrompt & lbl_ReadSaveTitle.Tag.ToString

        lbl_LoadWriteTitle.Text = m_FilePrompt & m_PathLoadFromFile

        lbl_WriteLoadHeader.Text = GetTranslatorEntry("lbl_WriteLoadHeader_Text")
        lbl_ReadSaveHeader.Text = GetTranslatorEntry("lbl_ReadSaveHeader_Text")

        ' Called from the constructor as well, so m_DifferentRowList must be created by its field
        ' initializer.
        btn_Diff.Enabled = (m_DifferentRowList.Count > 0)
        ttUpDownLoad.SetToolTip(btn_Diff, GetTranslatorEntry("btn_Diff_ToolTip"))

        SetDiffInfoText()

        ttUpDownLoad.SetToolTip(lbl_DiffInfo, String.Format(GetTranslatorEntry("lbl_DiffInfo_ToolTip"), lbl_ReadSaveHeader.Text, lbl_WriteLoadHeader.Text))

        tlpHeader.Update()

        m_IsLanguageSet = True

    End Sub

    ''' <summary>
    ''' Transmit the data from the application to the GUI control.
    ''' Read only the input argument from the parameter panel and update the GUI control respectively.
    ''' Don't send any data back to to parameter panel within this method. This will lead to an infinite loop.
    ''' </summary>
    ''' <param name="a_parameters"></param>
    ''' <param name="a_env"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_parameters() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        Dim currentAction = AppEnvironment.CurrentAction
        MyBase.UpdateDataToExternalControl(a_parameters, a_env)

        If Not m_ComponentsInitialized Then Exit Sub

        ' update data to GUI
        UpdateExternalControl(currentAction)

    End Sub


    ''' <summary>
    ''' Be informed about new information from the framework. This can be changed values of parameters which influence this control too.
    ''' Also the selected parameters from PF file.
    ''' </summary>
    ''' <param name="a_parameters"></param>
    ''' <param name="a_env"></param>
    ''' <remarks></remarks>
    Public Overrides Sub UpdateDataFromExternalControl(ByVal a_parameters() As MIDETRA.DTM.PrivateFunctions.IFunctionArgument, ByVal a_env As MIDETRA.DTM.PrivateFunctions.IAppEnvironment)
        MyBase.UpdateDataFromExternalControl(a_parameters, a_env)

        If Not m_ComponentsInitialized Then Exit Sub

        ' While a write sequence runs, intermediate updates are not compared against the loaded
        ' values.
        If m_CommState <> pfcCommState.None Then
            Exit Sub
        End If

        ' check the limits
        OutputAcceptError(a_parameters)

    End Sub
    ''' <summary>
    ''' re-do layout based on size changes
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        Try
            CGUIHelpers.SuspendDrawing(Me)
            MyBase.OnSizeChanged(e)

            ' use the same layout like the table layout panel (tlpUpDownload)
            If tlpHeader.ColumnStyles.Count - 1 >= 3 Then
                ' Header columns 0 and 1 take the widths of the table columns, so that the headers
                ' line up with the rows. This requires at least four header columns.
                tlpHeader.ColumnStyles(0).SizeType = Windows.Forms.SizeType.Absolute
                tlpHeader.ColumnStyles(0).Width = tlpUpDownload.GetColumnWidths()(0)

                Dim adaptedWidth As Integer = tlpUpDownload.GetColumnWidths()(1)
                If adaptedWidth >= 0 Then
                    tlpHeader.ColumnStyles(1).Width = adaptedWidth
                End If
            End If

            txtLoadWriteInfo.Height = GetTextBoxHeight(txtLoadWriteInfo, cMaxOutputLines)


        Finally

            CGUIHelpers.ResumeDrawing(Me)
        End Try

    End Sub
#End Region

#Region "Save data to file"
    Private Sub btn_SaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SaveToFile.Click

        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Txt (Tabstop) File|*.txt"
        sfd.Title = "Save Device Configuration*"
        sfd.InitialDirectory = m_DefaultPathDeviceConfiguration
        sfd.ShowDialog()

        ' The dialog result is not checked. An empty file name is the only cancel signal.
        If sfd.FileName = "" Then
            Return
        End If


        m_DefaultPathDeviceConfiguration = System.IO.Directory.GetParent(sfd.FileName).FullName

        Dim existingConfig As New List(Of String)

        ' Header line. Load only uses the first and third columns. The fourth column is for
        ' reading only.
        existingConfig.Add(String.Join(ControlChars.Tab, {"ParameterID", "LabelText", "Value (used by Load from File!)", "Comment (DisplayValue - not used by Load from File!)"}))

        Dim C As Control

        For row As Integer = 0 To tlpUpDownload.RowCount - 1
            ' get value control
            C = tlpUpDownload.GetControlFromPosition(CInt(tlpColumn.ReadData), row)
            If C IsNot Nothing AndAlso TypeOf C Is ParameterControl Then
                Dim paramCtrl As ParameterControl = DirectCast(C, ParameterControl)
                Dim visctrlSave As IParameterControl = paramCtrl

                ' save data only for visible controls
                If visctrlSave.ItemVisible Then
                    ' check only if the data is really provided
                    ' get the corrensponding function argument to read the version
                    Dim ArgumentIndex As Integer = -1
                    ' Saves the argument's Value, not the control's displayed text. Rows whose ID
                    ' has no argument are skipped.
                    ArgumentIndex = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = paramCtrl.ParameterId)
                    If ArgumentIndex >= 0 Then
                        existingConfig.Add(String.Join(ControlChars.Tab, {paramCtrl.ParameterId, paramCtrl.LabelText, FunctionArguments(ArgumentIndex).Value, FunctionArguments(ArgumentIndex).DisplayValue}))
                    End If

                End If
            End If
        Next


        Try
            ' UTF-8, the same encoding that Load reads.
            System.IO.File.WriteAllLines(sfd.FileName, existingConfig.ToArray(), System.Text.Encoding.UTF8)
            lbl_ReadSaveTitle.Tag = System.IO.Path.GetFileName(sfd.FileName)
        Catch ex As Exception

            Dim Label As String = AppEnvironment.AppropriateGuiLabel
            Dim Msg As String = ex.Message

            Dim Icon As MessageBoxIcon = MessageBoxIcon.Asterisk

            ' For this one HRESULT only the plain exception message is shown. Every other
            ' exception gets the full assembly and method report.
            If Runtime.InteropServices.Marshal.GetHRForException(ex) <> -2147024864 Then
                Label = "Exception occured in " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & _
                          System.Reflection.MethodBase.GetCurrentMethod().Name

                Msg = "Exception occured in " & ControlChars.NewLine & _
                "Assembly: " & System.Reflection.Assembly.GetExecutingAssembly.ToString & ControlChars.NewLine & _
                "Function: " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & _
                System.Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.NewLine & _
                "Exception Source: " & ex.Source & ControlChars.NewLine & _
                "Exception Message: " & ex.Message
            End If
            AppEnvironment.ShowMessage(Msg, Label, MessageBoxButtons.OK, Icon, MessageBoxDefaultButton.Button1)

            ' On failure the title shows the exception message in place of the file name.
            lbl_ReadSaveTitle.Tag = ex.Message

        End Try

        lbl_ReadSaveTitle.Text = m_FilePrompt & lbl_ReadSaveTitle.Tag.ToString
        ttUpDownLoad.SetToolTip(lbl_ReadSaveTitle, sfd.FileName)


    End Sub

#End Region

#Region "Read Data from Device"

    Private Sub btn_ReadFromDevice_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ReadFromDevice.Click
        Dim args As New ReadWriteRequestedEventArgs(ReadWriteRequestedEventArgs.ReadWriteModes.GetDeviceConfiguration, m_TreeID)
        RaiseReadWriteRequestedEvent(args)
        m_ReadRequested = True
        SetButtonState(AppEnvironment.CurrentAction, m_ReadRequested)
    End Sub

#End Region

#Region "Load data from file"
    Private Sub btn_LoadFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_LoadFromFile.Click

        Dim ofd As New OpenFileDialog()
        ofd.Filter = "Txt (Tabstop) File|*.txt|All Files|*.*"
        ofd.Title = "Load Device Configuration*"

        ofd.InitialDirectory = m_DefaultPathDeviceConfiguration
        ofd.ShowDialog()

        ' Choosing the file that is already loaded does nothing, so reloading requires a different
        ' file first.
        If (ofd.FileName = "") Or (ofd.FileName = m_PathLoadFromFile) Then
            Return
        End If

        m_DefaultPathDeviceConfiguration = System.IO.Directory.GetParent(ofd.FileName).FullName

        ' on start - or when the Load from file change - or Write finished new the look up will be initialized
        Dim visibleParamIDList As List(Of String)
        Try
            visibleParamIDList = New List(Of String)(System.IO.File.ReadAllLines(ofd.FileName, System.Text.Encoding.UTF8))

        Catch ex As Exception
            ' get the error message and output this as result
            Dim Label As String = AppEnvironment.AppropriateGuiLabel
            Dim Msg As String = ex.Message
            Dim Icon As MessageBoxIcon = MessageBoxIcon.Asterisk

            ' Same split as in Save: plain message for one HRESULT, full report for all others.
            If Runtime.InteropServices.Marshal.GetHRForException(ex) <> -2147024864 Then
                Label = "Exception occured in " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & _
                          System.Reflection.MethodBase.GetCurrentMethod().Name

                Msg = "Exception occured in " & ControlChars.NewLine & _
                "Assembly: " & System.Reflection.Assembly.GetExecutingAssembly.ToString & ControlChars.NewLine & _
                "Function: " & System.Reflection.MethodBase.GetCurrentMethod().ReflectedType.ToString & "." & _
                System.Reflection.MethodBase.GetCurrentMethod().Name & ControlChars.NewLine & _
                "Exception Source: " & ex.Source & ControlChars.NewLine & _
                "Exception Message: " & ex.Message
            End If

            AppEnvironment.ShowMessage(Msg, Label, MessageBoxButtons.OK, Icon, MessageBoxDefaultButton.Button1)

            ' update read button tooltip with error message
            lbl_LoadWriteTitle.Text = m_FilePrompt & ex.Message
            ttUpDownLoad.SetToolTip(lbl_LoadWriteTitle, ofd.FileName)
            Return
        End Try
        tlpUpDownload.SuspendLayout()

        ' Remove the existing DiffState
        ResetDiffState(False)

        ' The visible IDs as list, to find out the visible ID, if write or load is called
        ' If these IDs are not visible in the linked device then these values are also not transmitted from KMT. 
        ' So it is not necessary to change here the visibility for all read only parameters, which are not visible but 
        ' with a value. These sure values are the default values.

        Dim strCheckIDList As String = FunctionArguments(CInt(funcArgGeneral.VisibleWriteArgsIDList)).Value.Replace(" ", "")
        Dim strCheckIDs As New List(Of String)(strCheckIDList.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries))

        Dim argsSplit As String() = New String() {ControlChars.Tab}
        For Each ctrl As Control In tlpUpDownload.Controls
            If TypeOf ctrl Is ParameterControl Then
                Dim ctrlPos As TableLayoutPanelCellPosition = tlpUpDownload.GetCellPosition(ctrl)
                If ctrlPos.Column = CInt(tlpColumn.WriteData) Then
                    Dim paramCtrlRead As Control = GetControlFromTableLayoutPosition(tlpUpDownload, CInt(tlpColumn.ReadData), ctrlPos.Row)
                    If paramCtrlRead IsNot Nothing AndAlso TypeOf paramCtrlRead Is ParameterControl Then

                        Dim readParamCtrl As ParameterControl = DirectCast(paramCtrlRead, ParameterControl)
                        Dim paramCtrlWrite As ParameterControl = DirectCast(ctrl, ParameterControl)
                        Dim visctrlWrite As IParameterControl = paramCtrlWrite
                        ' A file line matches when it has a value, the third tab field, and its
                        ' first tab field equals the ID of the read control in the same row. The
                        ' value then goes to the write control's argument, so saved files carry
                        ' read-side IDs. The first matching line wins.
                        Dim ResultLine As String = visibleParamIDList.Find(Function(singleline As String)
                                                                               Dim fields() As String = singleline.Split(argsSplit, StringSplitOptions.None)
                                                                               Return fields(0) = readParamCtrl.ParameterId AndAlso fields.Length > 2
                                                                           End Function)
                        If ResultLine IsNot Nothing Then
                            ' the visibility reveals read only - if the code is found in the file
                            Dim ArgumentIndex As Integer = -1

                            ArgumentIndex = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = paramCtrlWrite.ParameterId)
                            If ArgumentIndex >= 0 Then

                                ' The third tab field is the value.
                                FunctionArguments(ArgumentIndex).Value = ResultLine.Split(argsSplit, StringSplitOptions.None)(2)
                                paramCtrlWrite.Visible = True

                            End If

                        Else
                            ' Parameters missing from the file are hidden, which keeps them out of
                            ' the general write stage.
                            If visctrlWrite.ItemVisible Then
                                visctrlWrite.ItemVisible = False
                            End If
                        End If

                        ' IDs listed in VisibleWriteArgsIDList are always shown, even when the file
                        ' does not contain them.
                        If strCheckIDs.Contains(paramCtrlWrite.ParameterId) Then
                            ' Check if the default Value is written, also for not visible parameters
                            paramCtrlWrite.Visible = True

                        End If

                    End If
                End If
            End If
        Next

        tlpHeader.SuspendLayout()
        m_PathLoadFromFile = ofd.FileName
        ' The path is also stored in the function argument, so it outlives this control and
        ' re-enables Write in SetButtonState.
        FunctionArguments(CInt(funcArgGeneral.PathLoadFromFile)).Value = m_PathLoadFromFile

        lbl_LoadWriteTitle.Text = m_FilePrompt & m_PathLoadFromFile
        ttUpDownLoad.SetToolTip(lbl_LoadWriteTitle, m_PathLoadFromFile)
        ResetLoadWriteInfo()

        SetButtonState(AppEnvironment.CurrentAction, False)

        tlpHeader.ResumeLayout()
        tlpUpDownload.ResumeLayout()

        ' The framework update leads back to UpdateExternalControl, where the diff markers are
        ' rebuilt. That is why ResetDiffState above is called without refreshing the count text.
        RaiseUpdateDataEvent()

    End Sub


#End Region

#Region "Write data to device"

    Private m_CommState As pfcCommState = pfcCommState.None

    ' Function is called only by the UI! Never set Protection parameter by a button command.
    ' Indirect way is to switch off the protection in the transmitter automatically by frame (between the check and start write button) - maybe this is a very bad idea (I think not).

    Private Sub btn_WriteToDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_WriteToDevice.Click

        ' The state has to be set before WriteToDevice, because OperationWithDevice_Success picks
        ' the next stage from m_CommState when the transaction finishes.
        m_CommState = pfcCommState.DisableKMTParamProtection
        Dim WriteProtectCode As String = Me.FunctionArguments(CInt(funcArgGeneral.WriteProtectCodeWriteParamID)).Value
        Dim PasswordCode As String = Me.FunctionArguments(CInt(funcArgGeneral.PasswordWriteParamID)).Value

        Dim WriteProtectCodeIndex As Integer = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = WriteProtectCode)

        Dim PasswordIndex As Integer = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = PasswordCode)

        If WriteProtectCodeIndex < 0 OrElse PasswordIndex < 0 Then
            AppEnvironment.ShowMessage("Parameters to disable protection not found!", AppEnvironment.AppropriateGuiLabel, MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            m_CommState = pfcCommState.None
            Exit Sub
        End If

        ' The codes that disable the protection are the DefaultValues that the parameter file gives
        ' the two arguments.
        Dim DisableProtectParameters(1) As IFunctionArgument

        DisableProtectParameters(0) = FunctionArguments(WriteProtectCodeIndex)
        DisableProtectParameters(0).Value = DisableProtectParameters(0).DefaultValue

        DisableProtectParameters(1) = FunctionArguments(PasswordIndex)
        DisableProtectParameters(1).Value = DisableProtectParameters(1).DefaultValue

        WriteToDevice(DisableProtectParameters)

        ' clean out previous pending write and read messages
        ResetLoadWriteInfo()

        OutputLoadWriteInfo(GetTranslatorEntry("msg_TransmittingDisabledWriteProtection"))

        SetButtonState(AppEnvironment.CurrentAction, True)

    End Sub

    Private Sub tlpUpDownload_CellPaint(sender As Object, e As System.Windows.Forms.TableLayoutCellPaintEventArgs) Handles tlpUpDownload.CellPaint
        ' Frames the write cell of the error row with a red 2 px pen.
        If m_ErrRow >= 0 AndAlso e.Column = CInt(tlpColumn.WriteData) AndAlso e.Row = m_ErrRow Then
            Using RedPen As New Pen(Color.Red, 2)
                e.Graphics.DrawRectangle(RedPen, e.CellBounds)
            End Using
        End If

    End Sub

    Private m_DifferentRowPos As Integer = -1
    Private m_DifferentRowList As New List(Of Integer)
    Private m_ErrRow As Integer = -1

    Private Sub btn_Diff_Click(sender As Object, e As System.EventArgs) Handles btn_Diff.Click

        If m_DifferentRowList.Count < 0 Then
            Exit Sub
        End If

        Me.SuspendLayout()
        tlpUpDownload.SuspendLayout()

        ' The first click goes to the first difference. Later clicks move to the next one and wrap
        ' around to the first after the last.
        If m_DifferentRowPos = -1 Then
            m_DifferentRowPos = m_DifferentRowList(0)
        Else
            ResetSelectedDiffIcon()

            ' If the highlighted row is no longer a difference, for example after a reset,
            ' navigation restarts at the first one.
            If m_DifferentRowList.Contains(m_DifferentRowPos) Then
                Dim idx As Integer = m_DifferentRowList.IndexOf(m_DifferentRowPos)
                If idx + 1 < m_DifferentRowList.Count Then
                    m_DifferentRowPos = m_DifferentRowList(idx + 1)
                Else
                    m_DifferentRowPos = m_DifferentRowList(0)
                End If
            Else
                m_DifferentRowPos = m_DifferentRowList(0)
            End If
        End If
        ' check if a diff exist
        If m_DifferentRowPos = -1 Then
            Exit Sub
        End If
        ' from here the m_DifferentRowPos will be changed to the next diff

        Dim ctrl As Control = tlpUpDownload.GetControlFromPosition(CInt(tlpColumn.DiffIcon), m_DifferentRowPos)
        If TypeOf (ctrl) Is Label Then
            ctrl.SuspendLayout()
            ctrl.BackColor = Color.FromArgb(0, 93, 168)
            TableScrollIntoView(ctrl)
            ctrl.ResumeLayout()
        End If

        tlpUpDownload.ResumeLayout()
        Me.ResumeLayout()

    End Sub

    Private Sub txtLoadWriteInfo_Click(sender As Object, e As System.EventArgs) Handles txtLoadWriteInfo.Click
        ' Scrolls to the parameter named in the error text.
        If m_ErrRow <> -1 Then
            TableScrollIntoView(tlpUpDownload.GetControlFromPosition(CInt(tlpColumn.WriteData), m_ErrRow))
        End If
    End Sub

    ''' <summary>
    ''' Resets the display output - typically affects the event text
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub m_RegionTimer_Tick(sender As Object, e As System.EventArgs) Handles m_RegionTimer.Tick
        ' region has been visible once
        If m_RegionTimer IsNot Nothing Then
            ' Disposing and clearing the timer re-enables UpdateExternalControl.
            m_RegionTimer.Dispose()
            m_RegionTimer = Nothing
        End If
    End Sub


    Private Sub OperationWithDevice_Success() Handles MyBase.CommTransactionsFinished

        Select Case m_CommState

            Case pfcCommState.WriteData

                ' The next completion writes the arguments after LastCurveData.
                m_CommState = pfcCommState.WriteEndCurveData

                Dim CPlist As New List(Of IFunctionArgument)

                ' The range stops two before the StartWriteDeviceConfigCurve marker. The argument
                ' directly in front of the marker is not written in this stage. Only arguments
                ' whose write-column control is visible are sent, i.e. those found in the loaded
                ' file or listed in VisibleWriteArgsIDList.
                For index = (m_StartWriteDeviceConfigData + 1) To (m_StartWriteDeviceConfigCurve - 1 - 1)
                    Dim C As Control = GetParameterControlByFunctionArgument(FunctionArguments(index), tlpColumn.WriteData)
                    If C IsNot Nothing AndAlso TypeOf C Is ParameterControl AndAlso DirectCast(C, IParameterControl).ItemVisible Then
                        CPlist.Add(FunctionArguments(index))
                    End If
                Next

                WriteToDevice(CPlist.ToArray)
                ' The progress text names the first and last entry of CPlist, so at least one
                ' visible write control must lie in this range.
                OutputLoadWriteInfo(GetTranslatorEntry("msg_TransmittingParameters") & String.Format("'{0}'", CPlist(0).Name) & "  ..  " & String.Format("'{0}'", CPlist(CPlist.Count - 1).Name))

            Case pfcCommState.DisableKMTParamProtection

                ' Set to the next stage before writing, so that the next CommTransactionsFinished
                ' continues with the end of the table.
                m_CommState = pfcCommState.WriteCurveData

                ' Curve arguments begin right after the StartWriteDeviceConfigCurve marker
                ' argument.
                Dim index As Integer = (m_StartWriteDeviceConfigCurve + 1)

                ' The first two arguments after the marker are not part of this stage's write.
                index = index + 2

                Dim XYPointCount As Integer = 0

                ' Indices of the first X value and of the calibration point count are looked up by
                ' parameter ID. XValueIndex splits the range into the parameters written ahead of
                ' the table (CPlistP) and the table itself.
                Dim XValueIndex As Integer = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = m_ParFirstXValueID)
                Dim CalibCountIndex As Integer = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = m_ParNumberCalibPointsID)

                ' the values to write are in a complete different sequence as the indexes, to allow update of values based on the structure in the device
                Dim CPlistP As New List(Of IFunctionArgument)
                Dim CPListX As New List(Of IFunctionArgument)
                Dim CPListY As New List(Of IFunctionArgument)

                ' The range ends at XValueIndex + m_MaxCurvesData - 1. With 10 points, 2 curves
                ' and 2 coordinates that is XValueIndex + 39. If XValueIndex is -1, only the
                ' parameter part below it stays empty and the table bounds shift.
                For index1 = (index) To (XValueIndex + m_MaxCurvesData - 1)
                    If index1 < XValueIndex Then
                        ' the value for the first x1 point will be used after the write transaction to get the old X1-Value
                        CPlistP.Add(FunctionArguments(index1))

                        ' XYPointCount is only set when the calibration count lies between the
                        ' start index and XValueIndex. Otherwise it stays 0, and no X/Y pairs are
                        ' added to the write.
                        If index1 = CalibCountIndex Then
                            ' The stored count plus one gives the number of X/Y points to send. A
                            ' count of 4 sends 5 points.
                            XYPointCount = FunctionArguments(index1).IntValue + 1
                        End If

                    ElseIf index1 < XValueIndex + m_MaxCurvesData Then
                        ' the X1 and Y1 values will be used after a write transaction to get the old X1,Y1-Value. So in the write table they will written in the first row and later copied to X1 and Y1
                        If (index1 < XValueIndex + m_MaxCurvePoints * m_CountOfCurveCoordinates) Then
                            ' The first m_MaxCurvePoints * m_CountOfCurveCoordinates arguments
                            ' form the X block. Only the first XYPointCount *
                            ' m_CountOfCurveCoordinates of them are kept. With 5 points and 2
                            ' coordinates that is 10.
                            If CPListX.Count < (XYPointCount * m_CountOfCurveCoordinates) Then
                                CPListX.Add(FunctionArguments(index1))
                            End If
                        Else
                            ' Everything after the X block goes to the Y block, capped the same
                            ' way. Blocks of further curves add nothing once the cap is reached.
                            If CPListY.Count < (XYPointCount * m_CountOfCurveCoordinates) Then
                                CPListY.Add(FunctionArguments(index1))
                            End If
                        End If
                    End If
                Next

                ' Update all x/y pairs for the selected x/y count to write a complete x/y pair table
                Dim CPList As New List(Of IFunctionArgument)
                Dim idx As Integer = 0
                ' Two entries are taken from each list per point, in the order X(i), X(i+1), Y(i),
                ' Y(i+1). Each list must therefore hold at least 2 × XYPointCount entries. 5
                ' points give 20 arguments.
                For index1 = 0 To XYPointCount - 1
                    CPList.Add(CPListX(idx))
                    CPList.Add(CPListX(idx + 1))
                    CPList.Add(CPListY(idx))
                    CPList.Add(CPListY(idx + 1))
                    idx = idx + 2
                Next

                ' The parameters before the first X value are sent ahead of the interleaved table,
                ' in the same transaction.
                Dim CPListAll As New List(Of IFunctionArgument)
                CPListAll.AddRange(CPlistP)
                CPListAll.AddRange(CPList)

                WriteToDevice(CPListAll.ToArray)
                OutputLoadWriteInfo(GetTranslatorEntry("msg_TransmittingLinearizationTable"))

            Case pfcCommState.WriteCurveData

                ' The next completion writes the general parameters.
                m_CommState = pfcCommState.WriteData

                Dim ParamIDCalibPointsXY As String = Me.FunctionArguments(CInt(funcArgGeneral.FirstXValueIndexWriteParamID)).Value
                Dim FirstXValueIndex As Integer = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = ParamIDCalibPointsXY)

                Dim ParamIDLastCurveData As String = Me.FunctionArguments(CInt(funcArgGeneral.LastCurveData)).Value
                Dim LastCurveDataIndex As Integer = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = ParamIDLastCurveData)

                Dim LastCurvList As New List(Of IFunctionArgument)

                ' Sends every argument from just after the X/Y range up to and including the
                ' LastCurveData argument. With XValueIndex 100 and 40 curve values, this starts at
                ' index 140.
                For index = (FirstXValueIndex + m_MaxCurvesData) To LastCurveDataIndex
                    LastCurvList.Add(FunctionArguments(index))
                Next

                WriteToDevice(LastCurvList.ToArray)
                OutputLoadWriteInfo(GetTranslatorEntry("msg_TransmittingEndLinearizationTable"))

            Case pfcCommState.WriteEndCurveData
                ' The next completion starts the status read instead of another write.
                m_CommState = pfcCommState.WriteCalibData

                Dim ParamIDLastCurveData As String = Me.FunctionArguments(CInt(funcArgGeneral.LastCurveData)).Value

                Dim LastCurveDataIndex As Integer = Array.FindIndex(FunctionArguments, Function(arg) arg.ID = ParamIDLastCurveData)

                Dim List As New List(Of IFunctionArgument)

                ' Writes all remaining arguments up to the end of FunctionArguments, regardless of
                ' visibility.
                For index = (LastCurveDataIndex + 1) To (FunctionArguments.Length - 1)
                    List.Add(FunctionArguments(index))
                Next

                WriteToDevice(List.ToArray)
                OutputLoadWriteInfo(GetTranslatorEntry("msg_TransmittingCompletionData"))

            Case pfcCommState.WriteCalibData

                ' After this read completes, the status bytes are evaluated and the sequence ends.
                m_CommState = pfcCommState.ReadAdditionalTransmitterStatus

                Dim List As New List(Of IFunctionArgument)
                List.Add(FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte1)))
                List.Add(FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte2)))
                List.Add(FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte3)))
                ReadFromDevice(List.ToArray)
                OutputLoadWriteInfo(GetTranslatorEntry("msg_ReadTransmitterStatus"))


            Case pfcCommState.ReadAdditionalTransmitterStatus

                ResetLoadWriteInfo()

                SetButtonState(AppEnvironment.CurrentAction, False)

                ' CByte throws an OverflowException if IntValue lies outside 0..255.
                Dim StatusByte1 As Byte = CByte(FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte1)).IntValue())
                Dim StatusByte2 As Byte = CByte(FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte2)).IntValue())
                Dim StatusByte3 As Byte = CByte(FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte3)).IntValue())

                Dim TextOutput As String = String.Empty
                ' Only byte 1 bits 3 to 5, byte 2 bits 0 and 1, and byte 3 bits 0 and 1 are
                ' checked. Any of them set reports an invalid linearisation table and lists the
                ' bit texts taken from RawDisplayList at the same position.
                If IsBitSet(StatusByte1, 3) Then
                    TextOutput = TextOutput & Environment.NewLine & "Byte 1, Bit " & FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte1)).RawDisplayList(3)
                End If
                If IsBitSet(StatusByte1, 4) Then
                    TextOutput = TextOutput & Environment.NewLine & "Byte 1, Bit " & FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte1)).RawDisplayList(4)
                End If
                If IsBitSet(StatusByte1, 5) Then
                    TextOutput = TextOutput & Environment.NewLine & "Byte 1, Bit " & FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte1)).RawDisplayList(5)
                End If
                If IsBitSet(StatusByte2, 0) Then
                    TextOutput = TextOutput & Environment.NewLine & "Byte 2, Bit " & FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte2)).RawDisplayList(0)
                End If
                If IsBitSet(StatusByte2, 1) Then
                    TextOutput = TextOutput & Environment.NewLine & "Byte 2, Bit " & FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte2)).RawDisplayList(1)
                End If
                If IsBitSet(StatusByte3, 0) Then
                    TextOutput = TextOutput & Environment.NewLine & "Byte 3, Bit " & FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte3)).RawDisplayList(0)
                End If
                If IsBitSet(StatusByte3, 1) Then
                    TextOutput = TextOutput & Environment.NewLine & "Byte 3, Bit " & FunctionArguments(CInt(funcArgGeneral.AdditionalTransmitterStatusByte3)).RawDisplayList(1)
                End If

                ' No checked bit set means success. The colour used here also stops
                ' OutputParameterCheck from adding its text afterwards.
                If String.IsNullOrEmpty(TextOutput) Then
                    OutputLoadWriteInfo(GetTranslatorEntry("msg_SuccessfullyTransmittedDeviceConfiguartion"), cSuccessTextColor)
                Else
                    OutputLoadWriteInfo(GetTranslatorEntry("msg_InvalidNewLinTable") & TextOutput, cErrorTextColor)
                End If

                m_CommState = pfcCommState.None

        End Select

    End Sub


#End Region


    Private Sub OperationWithDevice_Error(a_args As MIDETRA.DTM.PrivateFunctions.ICommunicationItemEventArgs) Handles MyBase.CommTransactionsFinishedWithError
        ' A failure in any stage resets the state, so the remaining stages are not sent and the
        ' sequence must be started again from the button.
        m_CommState = pfcCommState.None

        OutputWriteError(a_args)
        SetButtonState(AppEnvironment.CurrentAction, False)
        RaiseUpdateDataEvent()

    End Sub

End Class
