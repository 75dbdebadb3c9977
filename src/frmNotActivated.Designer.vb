<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNotActivated
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNotActivated))
        Me.lblTitle = New System.Windows.Forms.Label
        Me.lblReasons0 = New System.Windows.Forms.Label
        Me.lblReasons1 = New System.Windows.Forms.Label
        Me.lblReasons2 = New System.Windows.Forms.Label
        Me.lblReasons3 = New System.Windows.Forms.Label
        Me.lblPolarWebsite = New System.Windows.Forms.Label
        Me.lblNotActivated = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblReasons4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 18.0!)
        Me.lblTitle.ForeColor = System.Drawing.Color.Navy
        Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTitle.Location = New System.Drawing.Point(4, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(390, 28)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Polar Si Excel x64 Engine"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblReasons0
        '
        Me.lblReasons0.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblReasons0.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReasons0.Location = New System.Drawing.Point(4, 72)
        Me.lblReasons0.Name = "lblReasons0"
        Me.lblReasons0.Size = New System.Drawing.Size(390, 16)
        Me.lblReasons0.TabIndex = 1
        Me.lblReasons0.Text = "Possible reasons:"
        '
        'lblReasons1
        '
        Me.lblReasons1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblReasons1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReasons1.Location = New System.Drawing.Point(4, 96)
        Me.lblReasons1.Name = "lblReasons1"
        Me.lblReasons1.Size = New System.Drawing.Size(390, 16)
        Me.lblReasons1.TabIndex = 2
        Me.lblReasons1.Text = "1. No FLEXlm license available"
        '
        'lblReasons2
        '
        Me.lblReasons2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblReasons2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReasons2.Location = New System.Drawing.Point(4, 116)
        Me.lblReasons2.Name = "lblReasons2"
        Me.lblReasons2.Size = New System.Drawing.Size(390, 16)
        Me.lblReasons2.TabIndex = 3
        Me.lblReasons2.Text = "2. The FLEXlm license is not correct for this version of software"
        '
        'lblReasons3
        '
        Me.lblReasons3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblReasons3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReasons3.Location = New System.Drawing.Point(4, 136)
        Me.lblReasons3.Name = "lblReasons3"
        Me.lblReasons3.Size = New System.Drawing.Size(390, 16)
        Me.lblReasons3.TabIndex = 4
        Me.lblReasons3.Text = "3. Possible incorrect license path set – please see AP610"
        '
        'lblPolarWebsite
        '
        Me.lblPolarWebsite.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblPolarWebsite.Font = New System.Drawing.Font("Arial", 20.25!)
        Me.lblPolarWebsite.ForeColor = System.Drawing.Color.Navy
        Me.lblPolarWebsite.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPolarWebsite.Location = New System.Drawing.Point(4, 184)
        Me.lblPolarWebsite.Name = "lblPolarWebsite"
        Me.lblPolarWebsite.Size = New System.Drawing.Size(390, 32)
        Me.lblPolarWebsite.TabIndex = 7
        Me.lblPolarWebsite.Text = "www.eltalio.example"
        Me.lblPolarWebsite.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNotActivated
        '
        Me.lblNotActivated.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblNotActivated.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNotActivated.Location = New System.Drawing.Point(4, 47)
        Me.lblNotActivated.Name = "lblNotActivated"
        Me.lblNotActivated.Size = New System.Drawing.Size(390, 21)
        Me.lblNotActivated.TabIndex = 8
        Me.lblNotActivated.Text = "Your license does not allow the use of this software."
        '
        'btnOK
        '
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.Location = New System.Drawing.Point(400, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.TabIndex = 9
        Me.btnOK.Text = "OK"
        '
        'lblReasons4
        '
        Me.lblReasons4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblReasons4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblReasons4.Location = New System.Drawing.Point(4, 156)
        Me.lblReasons4.Name = "lblReasons4"
        Me.lblReasons4.Size = New System.Drawing.Size(390, 16)
        Me.lblReasons4.TabIndex = 10
        Me.lblReasons4.Text = "4. Expired license needs removing from license folder"
        '
        'frmNotActivated
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(486, 224)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblReasons4)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblNotActivated)
        Me.Controls.Add(Me.lblPolarWebsite)
        Me.Controls.Add(Me.lblReasons3)
        Me.Controls.Add(Me.lblReasons2)
        Me.Controls.Add(Me.lblReasons1)
        Me.Controls.Add(Me.lblReasons0)
        Me.Controls.Add(Me.lblTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNotActivated"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Polar Si Excel x64 Engine Not Activated"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblPolarWebsite As System.Windows.Forms.Label
    Friend WithEvents lblReasons0 As System.Windows.Forms.Label
    Friend WithEvents lblReasons1 As System.Windows.Forms.Label
    Friend WithEvents lblReasons2 As System.Windows.Forms.Label
    Friend WithEvents lblReasons3 As System.Windows.Forms.Label
    Friend WithEvents lblNotActivated As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lblReasons4 As System.Windows.Forms.Label
End Class
