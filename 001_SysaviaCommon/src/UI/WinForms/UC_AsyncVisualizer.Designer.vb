Namespace UI.WinForms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_AsyncVisualizer(Of T)
    Inherits System.Windows.Forms.UserControl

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
        Me.PB_Spinner = New System.Windows.Forms.PictureBox()
        Me.L_StatusText = New System.Windows.Forms.Label()
        CType(Me.PB_Spinner, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PB_Spinner
        '
        Me.PB_Spinner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PB_Spinner.Location = New System.Drawing.Point(0, 0)
        Me.PB_Spinner.Margin = New System.Windows.Forms.Padding(9)
        Me.PB_Spinner.Name = "PB_Spinner"
        Me.PB_Spinner.Size = New System.Drawing.Size(140, 140)
        Me.PB_Spinner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PB_Spinner.TabIndex = 0
        Me.PB_Spinner.TabStop = False
        '
        'L_StatusText
        '
        Me.L_StatusText.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.L_StatusText.Font = New System.Drawing.Font("Arial Unicode MS", 10.0!, System.Drawing.FontStyle.Bold)
        Me.L_StatusText.Location = New System.Drawing.Point(0, 119)
        Me.L_StatusText.Name = "L_StatusText"
        Me.L_StatusText.Size = New System.Drawing.Size(140, 21)
        Me.L_StatusText.TabIndex = 1
        Me.L_StatusText.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'UC_AsyncVisualizer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PB_Spinner)
        Me.Controls.Add(Me.L_StatusText)
        Me.Name = "UC_AsyncVisualizer"
        Me.Size = New System.Drawing.Size(140, 140)
        CType(Me.PB_Spinner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PB_Spinner As PictureBox
    Friend WithEvents L_StatusText As Label
End Class
End Namespace
