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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtTest = New System.Windows.Forms.Button
        Me.LV1 = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'BtTest
        '
        Me.BtTest.Location = New System.Drawing.Point(53, 61)
        Me.BtTest.Name = "BtTest"
        Me.BtTest.Size = New System.Drawing.Size(144, 23)
        Me.BtTest.TabIndex = 0
        Me.BtTest.Text = "Test / Clic one by one"
        Me.BtTest.UseVisualStyleBackColor = True
        '
        'LV1
        '
        Me.LV1.Location = New System.Drawing.Point(33, 117)
        Me.LV1.Name = "LV1"
        Me.LV1.Size = New System.Drawing.Size(179, 119)
        Me.LV1.TabIndex = 1
        Me.LV1.UseCompatibleStateImageBehavior = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(237, 261)
        Me.Controls.Add(Me.LV1)
        Me.Controls.Add(Me.BtTest)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.Text = "Use Dll"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtTest As System.Windows.Forms.Button
    Friend WithEvents LV1 As System.Windows.Forms.ListView

End Class
