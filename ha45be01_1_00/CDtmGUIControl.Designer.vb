Partial Class CDtmGUIControl

    'Control overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region "Component Designer generated code "

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Me.Name = "CDtmGUIControl"
        Me.Size = New System.Drawing.Size(776, 640)
    End Sub
    'System.ComponentModel.Container class is required by the Component Designer
    Private components As System.ComponentModel.IContainer

#End Region

End Class
