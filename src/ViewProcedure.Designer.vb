Partial Class ViewProcedure
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents richProcedure As System.Windows.Forms.RichTextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.richProcedure = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'richProcedure
        '
        Me.richProcedure.Dock = System.Windows.Forms.DockStyle.Fill
        Me.richProcedure.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.richProcedure.Name = "richProcedure"
        Me.richProcedure.Size = New System.Drawing.Size(416, 214)
        Me.richProcedure.TabIndex = 0
        Me.richProcedure.Text = ""
        '
        'ViewProcedure
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(416, 214)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.richProcedure})
        Me.Name = "ViewProcedure"
        Me.Text = "ViewProcedure"
        Me.ResumeLayout(False)

    End Sub

End Class
