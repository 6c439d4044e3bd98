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
        Me.rtConversation = New System.Windows.Forms.RichTextBox()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'rtConversation
        '
        Me.rtConversation.BackColor = System.Drawing.Color.Black
        Me.rtConversation.Font = New System.Drawing.Font("Consolas", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtConversation.Location = New System.Drawing.Point(0, 0)
        Me.rtConversation.Name = "rtConversation"
        Me.rtConversation.ReadOnly = True
        Me.rtConversation.Size = New System.Drawing.Size(900, 589)
        Me.rtConversation.TabIndex = 0
        Me.rtConversation.Text = ""
        '
        'txtInput
        '
        Me.txtInput.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtInput.Location = New System.Drawing.Point(0, 617)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(900, 30)
        Me.txtInput.TabIndex = 1
        '
        'btnSend
        '
        Me.btnSend.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnSend.Location = New System.Drawing.Point(0, 584)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(900, 33)
        Me.btnSend.TabIndex = 2
        Me.btnSend.Text = "Send"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AcceptButton = Me.btnSend
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 23.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 647)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.rtConversation)
        Me.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Psychic"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents rtConversation As RichTextBox
    Friend WithEvents txtInput As TextBox
    Friend WithEvents btnSend As Button
End Class
