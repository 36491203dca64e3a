<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbElev = New System.Windows.Forms.CheckBox()
        Me.btnConvert = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cbElev
        '
        Me.cbElev.AutoSize = True
        Me.cbElev.Location = New System.Drawing.Point(12, 16)
        Me.cbElev.Name = "cbElev"
        Me.cbElev.Size = New System.Drawing.Size(70, 17)
        Me.cbElev.TabIndex = 0
        Me.cbElev.Text = "Elevation"
        Me.cbElev.UseVisualStyleBackColor = True
        '
        'btnConvert
        '
        Me.btnConvert.Location = New System.Drawing.Point(120, 12)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(100, 23)
        Me.btnConvert.TabIndex = 1
        Me.btnConvert.Text = "Convert"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(234, 47)
        Me.Controls.Add(Me.cbElev)
        Me.Controls.Add(Me.btnConvert)
        Me.Name = "Form1"
        Me.Text = "gsd2gpx converter"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbElev As System.Windows.Forms.CheckBox
    Friend WithEvents btnConvert As System.Windows.Forms.Button

End Class
