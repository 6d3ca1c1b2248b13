Partial Class Form1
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtNombreA = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDate = New System.Windows.Forms.TextBox
        Me.cmdGO = New System.Windows.Forms.Button
        Me.labDate = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nombre A:"
        '
        'txtNombreA
        '
        Me.txtNombreA.Location = New System.Drawing.Point(176, 16)
        Me.txtNombreA.Name = "txtNombreA"
        Me.txtNombreA.Size = New System.Drawing.Size(224, 31)
        Me.txtNombreA.TabIndex = 1
        Me.txtNombreA.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Date:"
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(176, 56)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(224, 31)
        Me.txtDate.TabIndex = 3
        Me.txtDate.Text = ""
        '
        'cmdGO
        '
        Me.cmdGO.Location = New System.Drawing.Point(240, 112)
        Me.cmdGO.Name = "cmdGO"
        Me.cmdGO.Size = New System.Drawing.Size(160, 40)
        Me.cmdGO.TabIndex = 4
        Me.cmdGO.Text = "Go!"
        '
        'labDate
        '
        Me.labDate.AutoSize = True
        Me.labDate.Location = New System.Drawing.Point(16, 208)
        Me.labDate.Name = "labDate"
        Me.labDate.Size = New System.Drawing.Size(38, 24)
        Me.labDate.TabIndex = 5
        Me.labDate.Text = "??"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(321, 24)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "La nouvelle date est:"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(15, 24)
        Me.ClientSize = New System.Drawing.Size(424, 253)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.labDate, Me.cmdGO, Me.txtDate, Me.Label2, Me.txtNombreA, Me.Label1, Me.Label3})
        Me.Font = New System.Drawing.Font("Lucida Console", 18, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents cmdGO As System.Windows.Forms.Button
    Friend WithEvents txtNombreA As System.Windows.Forms.TextBox
    Friend WithEvents labDate As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
