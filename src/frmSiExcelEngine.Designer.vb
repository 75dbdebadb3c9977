<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSiExcelEngine
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSiExcelEngine))
        Me.lblResults = New System.Windows.Forms.Label()
        Me.lblParameters = New System.Windows.Forms.Label()
        Me.lblStructure = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblResults
        '
        Me.lblResults.AutoSize = True
        Me.lblResults.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblResults.Location = New System.Drawing.Point(12, 100)
        Me.lblResults.Name = "lblResults"
        Me.lblResults.Size = New System.Drawing.Size(0, 16)
        Me.lblResults.TabIndex = 2
        '
        'lblParameters
        '
        Me.lblParameters.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblParameters.ForeColor = System.Drawing.Color.Black
        Me.lblParameters.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblParameters.Location = New System.Drawing.Point(12, 41)
        Me.lblParameters.Name = "lblParameters"
        Me.lblParameters.Size = New System.Drawing.Size(584, 48)
        Me.lblParameters.TabIndex = 6
        Me.lblParameters.Text = "Parameters :"
        '
        'lblStructure
        '
        Me.lblStructure.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!)
        Me.lblStructure.ForeColor = System.Drawing.Color.Black
        Me.lblStructure.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblStructure.Location = New System.Drawing.Point(12, 9)
        Me.lblStructure.Name = "lblStructure"
        Me.lblStructure.Size = New System.Drawing.Size(584, 24)
        Me.lblStructure.TabIndex = 5
        Me.lblStructure.Text = "Structure :"
        '
        'frmSiExcelEngine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(623, 202)
        Me.Controls.Add(Me.lblParameters)
        Me.Controls.Add(Me.lblStructure)
        Me.Controls.Add(Me.lblResults)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSiExcelEngine"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Contoso Si Excel x64 Engine"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblResults As Label
    Friend WithEvents lblParameters As Label
    Friend WithEvents lblStructure As Label
End Class
