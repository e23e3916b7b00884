Namespace Lorbeto

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmUpdater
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
            Me.lblVersion = New System.Windows.Forms.Label()
            Me.txtDetails = New System.Windows.Forms.TextBox()
            Me.cmdDownload = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'lblVersion
            '
            Me.lblVersion.Location = New System.Drawing.Point(12, 9)
            Me.lblVersion.Name = "lblVersion"
            Me.lblVersion.Size = New System.Drawing.Size(458, 40)
            Me.lblVersion.TabIndex = 0
            '
            'txtDetails
            '
            Me.txtDetails.Location = New System.Drawing.Point(12, 52)
            Me.txtDetails.Multiline = True
            Me.txtDetails.Name = "txtDetails"
            Me.txtDetails.ReadOnly = True
            Me.txtDetails.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.txtDetails.Size = New System.Drawing.Size(458, 220)
            Me.txtDetails.TabIndex = 1
            Me.txtDetails.TabStop = False
            '
            'cmdDownload
            '
            Me.cmdDownload.Location = New System.Drawing.Point(313, 284)
            Me.cmdDownload.Name = "cmdDownload"
            Me.cmdDownload.Size = New System.Drawing.Size(157, 40)
            Me.cmdDownload.TabIndex = 2
            Me.cmdDownload.Text = "Download"
            Me.cmdDownload.UseVisualStyleBackColor = True
            '
            'frmUpdater
            '
            Me.AcceptButton = Me.cmdDownload
            Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(482, 336)
            Me.Controls.Add(Me.lblVersion)
            Me.Controls.Add(Me.txtDetails)
            Me.Controls.Add(Me.cmdDownload)
            Me.Name = "frmUpdater"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Update available"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents lblVersion As System.Windows.Forms.Label
        Friend WithEvents txtDetails As System.Windows.Forms.TextBox
        Friend WithEvents cmdDownload As System.Windows.Forms.Button

    End Class

End Namespace
