Namespace Lorbeto

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class frmAbout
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
            Me.lblProduct = New System.Windows.Forms.Label()
            Me.lblVersion = New System.Windows.Forms.Label()
            Me.lblCompany = New System.Windows.Forms.Label()
            Me.lblLogFile = New System.Windows.Forms.Label()
            Me.cmdOK = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'lblProduct
            '
            Me.lblProduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.lblProduct.Location = New System.Drawing.Point(12, 15)
            Me.lblProduct.Name = "lblProduct"
            Me.lblProduct.Size = New System.Drawing.Size(418, 28)
            Me.lblProduct.TabIndex = 0
            '
            'lblVersion
            '
            Me.lblVersion.Location = New System.Drawing.Point(12, 50)
            Me.lblVersion.Name = "lblVersion"
            Me.lblVersion.Size = New System.Drawing.Size(418, 22)
            Me.lblVersion.TabIndex = 1
            '
            'lblCompany
            '
            Me.lblCompany.Location = New System.Drawing.Point(12, 78)
            Me.lblCompany.Name = "lblCompany"
            Me.lblCompany.Size = New System.Drawing.Size(418, 22)
            Me.lblCompany.TabIndex = 2
            '
            'lblLogFile
            '
            Me.lblLogFile.Location = New System.Drawing.Point(12, 106)
            Me.lblLogFile.Name = "lblLogFile"
            Me.lblLogFile.Size = New System.Drawing.Size(418, 44)
            Me.lblLogFile.TabIndex = 3
            '
            'cmdOK
            '
            Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.cmdOK.Location = New System.Drawing.Point(330, 160)
            Me.cmdOK.Name = "cmdOK"
            Me.cmdOK.Size = New System.Drawing.Size(100, 35)
            Me.cmdOK.TabIndex = 4
            Me.cmdOK.Text = "OK"
            Me.cmdOK.UseVisualStyleBackColor = True
            '
            'frmAbout
            '
            Me.AcceptButton = Me.cmdOK
            Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.CancelButton = Me.cmdOK
            Me.ClientSize = New System.Drawing.Size(442, 207)
            Me.Controls.Add(Me.lblProduct)
            Me.Controls.Add(Me.lblVersion)
            Me.Controls.Add(Me.lblCompany)
            Me.Controls.Add(Me.lblLogFile)
            Me.Controls.Add(Me.cmdOK)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "frmAbout"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents lblProduct As System.Windows.Forms.Label
        Friend WithEvents lblVersion As System.Windows.Forms.Label
        Friend WithEvents lblCompany As System.Windows.Forms.Label
        Friend WithEvents lblLogFile As System.Windows.Forms.Label
        Friend WithEvents cmdOK As System.Windows.Forms.Button

    End Class

End Namespace
