<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCalculationProgressDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCalculationProgressDialog))
        Me.lblFieldSolving = New System.Windows.Forms.Label()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.prgCalculationProgress = New System.Windows.Forms.ProgressBar()
        Me.lblStructure = New System.Windows.Forms.Label()
        Me.lblParameters = New System.Windows.Forms.Label()
        Me.grpGoalSeeker = New System.Windows.Forms.GroupBox()
        Me.lblGoalSeekImpedance = New System.Windows.Forms.Label()
        Me.txtGoalSeekImpedance = New System.Windows.Forms.TextBox()
        Me.lblGoalSeekProgress = New System.Windows.Forms.Label()
        Me.txtGoalSeekParameter = New System.Windows.Forms.TextBox()
        Me.lblGoalSeekParameter = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.grpGoalSeeker.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFieldSolving
        '
        resources.ApplyResources(Me.lblFieldSolving, "lblFieldSolving")
        Me.lblFieldSolving.ForeColor = System.Drawing.Color.Navy
        Me.lblFieldSolving.Name = "lblFieldSolving"
        '
        'cmdStop
        '
        resources.ApplyResources(Me.cmdStop, "cmdStop")
        Me.cmdStop.Name = "cmdStop"
        '
        'prgCalculationProgress
        '
        resources.ApplyResources(Me.prgCalculationProgress, "prgCalculationProgress")
        Me.prgCalculationProgress.Name = "prgCalculationProgress"
        '
        'lblStructure
        '
        resources.ApplyResources(Me.lblStructure, "lblStructure")
        Me.lblStructure.ForeColor = System.Drawing.Color.Black
        Me.lblStructure.Name = "lblStructure"
        '
        'lblParameters
        '
        resources.ApplyResources(Me.lblParameters, "lblParameters")
        Me.lblParameters.ForeColor = System.Drawing.Color.Black
        Me.lblParameters.Name = "lblParameters"
        '
        'grpGoalSeeker
        '
        Me.grpGoalSeeker.Controls.Add(Me.lblGoalSeekImpedance)
        Me.grpGoalSeeker.Controls.Add(Me.txtGoalSeekImpedance)
        Me.grpGoalSeeker.Controls.Add(Me.lblGoalSeekProgress)
        Me.grpGoalSeeker.Controls.Add(Me.txtGoalSeekParameter)
        Me.grpGoalSeeker.Controls.Add(Me.lblGoalSeekParameter)
        resources.ApplyResources(Me.grpGoalSeeker, "grpGoalSeeker")
        Me.grpGoalSeeker.Name = "grpGoalSeeker"
        Me.grpGoalSeeker.TabStop = False
        '
        'lblGoalSeekImpedance
        '
        resources.ApplyResources(Me.lblGoalSeekImpedance, "lblGoalSeekImpedance")
        Me.lblGoalSeekImpedance.Name = "lblGoalSeekImpedance"
        '
        'txtGoalSeekImpedance
        '
        resources.ApplyResources(Me.txtGoalSeekImpedance, "txtGoalSeekImpedance")
        Me.txtGoalSeekImpedance.Name = "txtGoalSeekImpedance"
        '
        'lblGoalSeekProgress
        '
        resources.ApplyResources(Me.lblGoalSeekProgress, "lblGoalSeekProgress")
        Me.lblGoalSeekProgress.Name = "lblGoalSeekProgress"
        '
        'txtGoalSeekParameter
        '
        resources.ApplyResources(Me.txtGoalSeekParameter, "txtGoalSeekParameter")
        Me.txtGoalSeekParameter.Name = "txtGoalSeekParameter"
        '
        'lblGoalSeekParameter
        '
        resources.ApplyResources(Me.lblGoalSeekParameter, "lblGoalSeekParameter")
        Me.lblGoalSeekParameter.Name = "lblGoalSeekParameter"
        '
        'frmCalculationProgressDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.grpGoalSeeker)
        Me.Controls.Add(Me.lblParameters)
        Me.Controls.Add(Me.lblStructure)
        Me.Controls.Add(Me.prgCalculationProgress)
        Me.Controls.Add(Me.cmdStop)
        Me.Controls.Add(Me.lblFieldSolving)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmCalculationProgressDialog"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.grpGoalSeeker.ResumeLayout(False)
        Me.grpGoalSeeker.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents prgCalculationProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblFieldSolving As System.Windows.Forms.Label
    Friend WithEvents lblStructure As System.Windows.Forms.Label
    Friend WithEvents lblParameters As System.Windows.Forms.Label
    Friend WithEvents grpGoalSeeker As System.Windows.Forms.GroupBox
    Friend WithEvents lblGoalSeekParameter As System.Windows.Forms.Label
    Friend WithEvents txtGoalSeekParameter As System.Windows.Forms.TextBox
    Friend WithEvents lblGoalSeekProgress As System.Windows.Forms.Label
    Friend WithEvents txtGoalSeekImpedance As System.Windows.Forms.TextBox
    Friend WithEvents lblGoalSeekImpedance As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
