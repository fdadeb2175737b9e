<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class main_form
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(main_form))
        Me.TextBox_log = New System.Windows.Forms.TextBox()
        Me.Button_main = New System.Windows.Forms.Button()
        Me.Button_test = New System.Windows.Forms.Button()
        Me.TextBox_rozestup = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TextBox_log
        '
        Me.TextBox_log.Location = New System.Drawing.Point(-1, 36)
        Me.TextBox_log.Multiline = True
        Me.TextBox_log.Name = "TextBox_log"
        Me.TextBox_log.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_log.Size = New System.Drawing.Size(294, 111)
        Me.TextBox_log.TabIndex = 3
        Me.TextBox_log.Text = resources.GetString("TextBox_log.Text")
        '
        'Button_main
        '
        Me.Button_main.Location = New System.Drawing.Point(219, 153)
        Me.Button_main.Name = "Button_main"
        Me.Button_main.Size = New System.Drawing.Size(74, 31)
        Me.Button_main.TabIndex = 2
        Me.Button_main.Text = "Export DXF"
        Me.Button_main.UseVisualStyleBackColor = True
        '
        'Button_test
        '
        Me.Button_test.Location = New System.Drawing.Point(201, 6)
        Me.Button_test.Name = "Button_test"
        Me.Button_test.Size = New System.Drawing.Size(92, 23)
        Me.Button_test.TabIndex = 1
        Me.Button_test.Text = "Testovací DXF"
        Me.Button_test.UseVisualStyleBackColor = True
        '
        'TextBox_rozestup
        '
        Me.TextBox_rozestup.Location = New System.Drawing.Point(103, 6)
        Me.TextBox_rozestup.Name = "TextBox_rozestup"
        Me.TextBox_rozestup.Size = New System.Drawing.Size(65, 20)
        Me.TextBox_rozestup.TabIndex = 0
        Me.TextBox_rozestup.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Rozteč pohledů:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(172, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(23, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "mm"
        '
        'main_form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 184)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox_rozestup)
        Me.Controls.Add(Me.Button_test)
        Me.Controls.Add(Me.Button_main)
        Me.Controls.Add(Me.TextBox_log)
        Me.Name = "main_form"
        Me.Text = "Export views to DXF"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox_log As System.Windows.Forms.TextBox
    Friend WithEvents Button_main As System.Windows.Forms.Button
    Friend WithEvents Button_test As System.Windows.Forms.Button
    Friend WithEvents TextBox_rozestup As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
