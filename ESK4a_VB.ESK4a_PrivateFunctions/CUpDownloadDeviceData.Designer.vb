<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CUpDownloadDeviceData
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUIComm

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CUpDownloadDeviceData))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.tlpHeader = New System.Windows.Forms.TableLayoutPanel()
        Me.lbl_LoadWriteTitle = New System.Windows.Forms.Label()
        Me.lbl_ReadSaveTitle = New System.Windows.Forms.Label()
        Me.flpFileCmd = New System.Windows.Forms.FlowLayoutPanel()
        Me.btn_ReadFromDevice = New System.Windows.Forms.Button()
        Me.btn_SaveToFile = New System.Windows.Forms.Button()
        Me.flpDeviceCmd = New System.Windows.Forms.FlowLayoutPanel()
        Me.lbl_DiffInfo = New System.Windows.Forms.Label()
        Me.btn_LoadFromFile = New System.Windows.Forms.Button()
        Me.btn_WriteToDevice = New System.Windows.Forms.Button()
        Me.btn_Diff = New System.Windows.Forms.Button()
        Me.lblReadSaveInfo = New System.Windows.Forms.Label()
        Me.lbl_ReadSaveHeader = New System.Windows.Forms.Label()
        Me.lbl_WriteLoadHeader = New System.Windows.Forms.Label()
        Me.txtLoadWriteInfo = New System.Windows.Forms.TextBox()
        Me.ttUpDownLoad = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlScroll = New System.Windows.Forms.Panel()
        Me.tlpUpDownload = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpHeader.SuspendLayout()
        Me.flpFileCmd.SuspendLayout()
        Me.flpDeviceCmd.SuspendLayout()
        Me.pnlScroll.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.tlpHeader.SetColumnSpan(Me.lblTitle, 4)
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Padding = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.lblTitle.Size = New System.Drawing.Size(600, 22)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Title*"
        '
        'tlpHeader
        '
        Me.tlpHeader.AutoSize = True
        Me.tlpHeader.ColumnCount = 4
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 260.0!))
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpHeader.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpHeader.Controls.Add(Me.lblTitle, 0, 0)
        Me.tlpHeader.Controls.Add(Me.lbl_LoadWriteTitle, 3, 3)
        Me.tlpHeader.Controls.Add(Me.lbl_ReadSaveTitle, 1, 3)
        Me.tlpHeader.Controls.Add(Me.flpFileCmd, 1, 2)
        Me.tlpHeader.Controls.Add(Me.flpDeviceCmd, 3, 2)
        Me.tlpHeader.Controls.Add(Me.btn_Diff, 2, 2)
        Me.tlpHeader.Controls.Add(Me.lblReadSaveInfo, 1, 4)
        Me.tlpHeader.Controls.Add(Me.lbl_ReadSaveHeader, 1, 1)
        Me.tlpHeader.Controls.Add(Me.lbl_WriteLoadHeader, 3, 1)
        Me.tlpHeader.Controls.Add(Me.txtLoadWriteInfo, 3, 4)
        Me.tlpHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlpHeader.Location = New System.Drawing.Point(0, 0)
        Me.tlpHeader.Name = "tlpHeader"
        Me.tlpHeader.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.tlpHeader.RowCount = 5
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpHeader.Size = New System.Drawing.Size(600, 118)
        Me.tlpHeader.TabIndex = 1
        '
        'lbl_LoadWriteTitle
        '
        Me.lbl_LoadWriteTitle.AutoSize = True
        Me.lbl_LoadWriteTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_LoadWriteTitle.Location = New System.Drawing.Point(310, 76)
        Me.lbl_LoadWriteTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_LoadWriteTitle.Name = "lbl_LoadWriteTitle"
        Me.lbl_LoadWriteTitle.Padding = New System.Windows.Forms.Padding(3)
        Me.lbl_LoadWriteTitle.Size = New System.Drawing.Size(290, 19)
        Me.lbl_LoadWriteTitle.TabIndex = 2
        Me.lbl_LoadWriteTitle.Text = "File:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'lbl_ReadSaveTitle
        '
        Me.lbl_ReadSaveTitle.AutoSize = True
        Me.lbl_ReadSaveTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_ReadSaveTitle.Location = New System.Drawing.Point(20, 76)
        Me.lbl_ReadSaveTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_ReadSaveTitle.Name = "lbl_ReadSaveTitle"
        Me.lbl_ReadSaveTitle.Padding = New System.Windows.Forms.Padding(3)
        Me.lbl_ReadSaveTitle.Size = New System.Drawing.Size(260, 19)
        Me.lbl_ReadSaveTitle.TabIndex = 2
        Me.lbl_ReadSaveTitle.Text = "File:"
        Me.lbl_ReadSaveTitle.Visible = False
        '
        'flpFileCmd
        '
        Me.flpFileCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flpFileCmd.AutoSize = True
        Me.flpFileCmd.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpFileCmd.Controls.Add(Me.btn_ReadFromDevice)
        Me.flpFileCmd.Controls.Add(Me.btn_SaveToFile)
        Me.flpFileCmd.Location = New System.Drawing.Point(23, 44)
        Me.flpFileCmd.Name = "flpFileCmd"
        Me.flpFileCmd.Size = New System.Drawing.Size(254, 29)
        Me.flpFileCmd.TabIndex = 3
        '
        'btn_ReadFromDevice
        '
        Me.btn_ReadFromDevice.AutoSize = True
        Me.btn_ReadFromDevice.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btn_ReadFromDevice.Image = CType(resources.GetObject("btn_ReadFromDevice.Image"), System.Drawing.Image)
        Me.btn_ReadFromDevice.Location = New System.Drawing.Point(3, 3)
        Me.btn_ReadFromDevice.Name = "btn_ReadFromDevice"
        Me.btn_ReadFromDevice.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.btn_ReadFromDevice.Size = New System.Drawing.Size(73, 23)
        Me.btn_ReadFromDevice.TabIndex = 3
        Me.btn_ReadFromDevice.Text = "Read*"
        Me.btn_ReadFromDevice.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btn_ReadFromDevice.UseVisualStyleBackColor = True
        '
        'btn_SaveToFile
        '
        Me.btn_SaveToFile.AutoSize = True
        Me.btn_SaveToFile.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btn_SaveToFile.Image = CType(resources.GetObject("btn_SaveToFile.Image"), System.Drawing.Image)
        Me.btn_SaveToFile.Location = New System.Drawing.Point(82, 3)
        Me.btn_SaveToFile.Name = "btn_SaveToFile"
        Me.btn_SaveToFile.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.btn_SaveToFile.Size = New System.Drawing.Size(72, 23)
        Me.btn_SaveToFile.TabIndex = 2
        Me.btn_SaveToFile.Text = "Save*"
        Me.btn_SaveToFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btn_SaveToFile.UseVisualStyleBackColor = True
        '
        'flpDeviceCmd
        '
        Me.flpDeviceCmd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flpDeviceCmd.AutoSize = True
        Me.flpDeviceCmd.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpDeviceCmd.Controls.Add(Me.lbl_DiffInfo)
        Me.flpDeviceCmd.Controls.Add(Me.btn_LoadFromFile)
        Me.flpDeviceCmd.Controls.Add(Me.btn_WriteToDevice)
        Me.flpDeviceCmd.Location = New System.Drawing.Point(313, 44)
        Me.flpDeviceCmd.Name = "flpDeviceCmd"
        Me.flpDeviceCmd.Size = New System.Drawing.Size(284, 29)
        Me.flpDeviceCmd.TabIndex = 4
        '
        'lbl_DiffInfo
        '
        Me.lbl_DiffInfo.AutoSize = True
        Me.lbl_DiffInfo.Location = New System.Drawing.Point(0, 3)
        Me.lbl_DiffInfo.Margin = New System.Windows.Forms.Padding(0, 3, 6, 3)
        Me.lbl_DiffInfo.Name = "lbl_DiffInfo"
        Me.lbl_DiffInfo.Padding = New System.Windows.Forms.Padding(0, 5, 5, 5)
        Me.lbl_DiffInfo.Size = New System.Drawing.Size(84, 23)
        Me.lbl_DiffInfo.TabIndex = 9
        Me.lbl_DiffInfo.Text = "0 Unterschiede"
        '
        'btn_LoadFromFile
        '
        Me.btn_LoadFromFile.AutoSize = True
        Me.btn_LoadFromFile.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btn_LoadFromFile.Image = CType(resources.GetObject("btn_LoadFromFile.Image"), System.Drawing.Image)
        Me.btn_LoadFromFile.Location = New System.Drawing.Point(93, 3)
        Me.btn_LoadFromFile.Name = "btn_LoadFromFile"
        Me.btn_LoadFromFile.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.btn_LoadFromFile.Size = New System.Drawing.Size(71, 23)
        Me.btn_LoadFromFile.TabIndex = 5
        Me.btn_LoadFromFile.Text = "Load*"
        Me.btn_LoadFromFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btn_LoadFromFile.UseVisualStyleBackColor = True
        '
        'btn_WriteToDevice
        '
        Me.btn_WriteToDevice.AutoSize = True
        Me.btn_WriteToDevice.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btn_WriteToDevice.Image = CType(resources.GetObject("btn_WriteToDevice.Image"), System.Drawing.Image)
        Me.btn_WriteToDevice.Location = New System.Drawing.Point(170, 3)
        Me.btn_WriteToDevice.Name = "btn_WriteToDevice"
        Me.btn_WriteToDevice.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.btn_WriteToDevice.Size = New System.Drawing.Size(72, 23)
        Me.btn_WriteToDevice.TabIndex = 8
        Me.btn_WriteToDevice.Text = "Write*"
        Me.btn_WriteToDevice.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btn_WriteToDevice.UseVisualStyleBackColor = True
        '
        'btn_Diff
        '
        Me.btn_Diff.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btn_Diff.AutoSize = True
        Me.btn_Diff.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btn_Diff.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btn_Diff.Enabled = False
        Me.btn_Diff.Image = CType(resources.GetObject("btn_Diff.Image"), System.Drawing.Image)
        Me.btn_Diff.Location = New System.Drawing.Point(284, 47)
        Me.btn_Diff.Margin = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.btn_Diff.Name = "btn_Diff"
        Me.btn_Diff.Size = New System.Drawing.Size(22, 22)
        Me.btn_Diff.TabIndex = 6
        Me.btn_Diff.UseVisualStyleBackColor = False
        '
        'lblReadSaveInfo
        '
        Me.lblReadSaveInfo.AutoSize = True
        Me.lblReadSaveInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblReadSaveInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblReadSaveInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblReadSaveInfo.Location = New System.Drawing.Point(20, 95)
        Me.lblReadSaveInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.lblReadSaveInfo.Name = "lblReadSaveInfo"
        Me.lblReadSaveInfo.Padding = New System.Windows.Forms.Padding(3)
        Me.lblReadSaveInfo.Size = New System.Drawing.Size(260, 20)
        Me.lblReadSaveInfo.TabIndex = 5
        Me.lblReadSaveInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblReadSaveInfo.Visible = False
        '
        'lbl_ReadSaveHeader
        '
        Me.lbl_ReadSaveHeader.AutoSize = True
        Me.lbl_ReadSaveHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_ReadSaveHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ReadSaveHeader.Location = New System.Drawing.Point(20, 22)
        Me.lbl_ReadSaveHeader.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_ReadSaveHeader.Name = "lbl_ReadSaveHeader"
        Me.lbl_ReadSaveHeader.Padding = New System.Windows.Forms.Padding(3)
        Me.lbl_ReadSaveHeader.Size = New System.Drawing.Size(260, 19)
        Me.lbl_ReadSaveHeader.TabIndex = 5
        Me.lbl_ReadSaveHeader.Text = "Actual device configuration "
        Me.lbl_ReadSaveHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_WriteLoadHeader
        '
        Me.lbl_WriteLoadHeader.AutoSize = True
        Me.lbl_WriteLoadHeader.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_WriteLoadHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_WriteLoadHeader.Location = New System.Drawing.Point(310, 22)
        Me.lbl_WriteLoadHeader.Margin = New System.Windows.Forms.Padding(0)
        Me.lbl_WriteLoadHeader.Name = "lbl_WriteLoadHeader"
        Me.lbl_WriteLoadHeader.Padding = New System.Windows.Forms.Padding(3)
        Me.lbl_WriteLoadHeader.Size = New System.Drawing.Size(290, 19)
        Me.lbl_WriteLoadHeader.TabIndex = 7
        Me.lbl_WriteLoadHeader.Text = "New device configuration "
        Me.lbl_WriteLoadHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtLoadWriteInfo
        '
        Me.txtLoadWriteInfo.BackColor = System.Drawing.SystemColors.Info
        Me.txtLoadWriteInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtLoadWriteInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtLoadWriteInfo.Location = New System.Drawing.Point(310, 95)
        Me.txtLoadWriteInfo.Margin = New System.Windows.Forms.Padding(0)
        Me.txtLoadWriteInfo.Multiline = True
        Me.txtLoadWriteInfo.Name = "txtLoadWriteInfo"
        Me.txtLoadWriteInfo.ReadOnly = True
        Me.txtLoadWriteInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLoadWriteInfo.Size = New System.Drawing.Size(290, 20)
        Me.txtLoadWriteInfo.TabIndex = 5
        Me.txtLoadWriteInfo.Visible = False
        '
        'pnlScroll
        '
        Me.pnlScroll.AutoScroll = True
        Me.pnlScroll.Controls.Add(Me.tlpUpDownload)
        Me.pnlScroll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlScroll.Location = New System.Drawing.Point(0, 118)
        Me.pnlScroll.Margin = New System.Windows.Forms.Padding(0)
        Me.pnlScroll.Name = "pnlScroll"
        Me.pnlScroll.Size = New System.Drawing.Size(600, 82)
        Me.pnlScroll.TabIndex = 2
        '
        'tlpUpDownload
        '
        Me.tlpUpDownload.AutoSize = True
        Me.tlpUpDownload.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tlpUpDownload.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.tlpUpDownload.ColumnCount = 4
        Me.tlpUpDownload.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpUpDownload.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpUpDownload.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.tlpUpDownload.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpUpDownload.Dock = System.Windows.Forms.DockStyle.Top
        Me.tlpUpDownload.Location = New System.Drawing.Point(0, 0)
        Me.tlpUpDownload.Name = "tlpUpDownload"
        Me.tlpUpDownload.RowCount = 1
        Me.tlpUpDownload.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 52.0!))
        Me.tlpUpDownload.Size = New System.Drawing.Size(600, 54)
        Me.tlpUpDownload.TabIndex = 1
        '
        'CUpDownloadDeviceData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(600, 0)
        Me.Controls.Add(Me.pnlScroll)
        Me.Controls.Add(Me.tlpHeader)
        Me.Name = "CUpDownloadDeviceData"
        Me.Size = New System.Drawing.Size(600, 200)
        Me.tlpHeader.ResumeLayout(False)
        Me.tlpHeader.PerformLayout()
        Me.flpFileCmd.ResumeLayout(False)
        Me.flpFileCmd.PerformLayout()
        Me.flpDeviceCmd.ResumeLayout(False)
        Me.flpDeviceCmd.PerformLayout()
        Me.pnlScroll.ResumeLayout(False)
        Me.pnlScroll.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents tlpHeader As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbl_LoadWriteTitle As System.Windows.Forms.Label
    Friend WithEvents lbl_ReadSaveTitle As System.Windows.Forms.Label
    Friend WithEvents flpFileCmd As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btn_SaveToFile As System.Windows.Forms.Button
    Friend WithEvents btn_ReadFromDevice As System.Windows.Forms.Button
    Friend WithEvents flpDeviceCmd As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btn_LoadFromFile As System.Windows.Forms.Button
    Friend WithEvents btn_WriteToDevice As System.Windows.Forms.Button
    Friend WithEvents lblReadSaveInfo As System.Windows.Forms.Label
    Friend WithEvents txtLoadWriteInfo As System.Windows.Forms.TextBox
    Friend WithEvents ttUpDownLoad As System.Windows.Forms.ToolTip
    Friend WithEvents btn_Diff As System.Windows.Forms.Button
    Friend WithEvents lbl_WriteLoadHeader As System.Windows.Forms.Label
    Friend WithEvents lbl_ReadSaveHeader As System.Windows.Forms.Label
    Friend WithEvents lbl_DiffInfo As System.Windows.Forms.Label
    Friend WithEvents pnlScroll As System.Windows.Forms.Panel
    Friend WithEvents tlpUpDownload As System.Windows.Forms.TableLayoutPanel

End Class
