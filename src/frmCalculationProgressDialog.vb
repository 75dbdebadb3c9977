''' <summary>
''' Shows the progress of a calculation. The caller sets the bar range and position, two captions
''' and a layout, and the Stop button passes a stop request to the calculation engine. While the
''' form is shown it uses the wait cursor and double-buffered painting, and closing restores the
''' default cursor.
''' </summary>
Public Class frmCalculationProgressDialog

    ''' <summary>
    ''' This is shared, so one setting applies to every dialog loaded afterwards; it is read only in
    ''' the Load handler.
    ''' </summary>
    Private Shared sblnHideStopButton As Boolean

    Public WriteOnly Property CurrentCalculationStepMax() As Integer
        Set(ByVal value As Integer)
            ' Set this before CurrentCalculationStep, because a ProgressBar throws when given a
            ' Value above its current Maximum.
            prgCalculationProgress.Maximum = value
        End Set
    End Property

    Public WriteOnly Property CurrentCalculationStep() As Integer
        Set(ByVal value As Integer)
            prgCalculationProgress.Value = value
        End Set
    End Property

    Public WriteOnly Property StructureLabel() As String
        Set(ByVal value As String)
            lblStructure.Text = value
        End Set
    End Property

    Public WriteOnly Property ParametersLabel() As String
        Set(ByVal value As String)
            lblParameters.Text = value
        End Set
    End Property

    Public WriteOnly Property DialogStyle() As String
        Set(ByVal value As String)
            ' Any other string leaves size and visibility unchanged. "Standard" does not make
            ' lblParameters visible again, so after "GoalSeek" that label stays hidden.
            Select Case value
                Case "Standard"
                    Me.Width = 608
                    Me.Height = 185
                    grpGoalSeeker.Visible = False
                Case "GoalSeek"
                    Me.Width = 608
                    Me.Height = 275
                    grpGoalSeeker.Visible = True
                    lblParameters.Visible = False
            End Select
        End Set
    End Property

    Public Shared WriteOnly Property HideStopButton() As Boolean
        Set(ByVal value As Boolean)
            sblnHideStopButton = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub cmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStop.Click

        ' Stopping is left to the engine, and the dialog does not close itself here.
        CCalcEngine.BEMTerminateCalculation()

    End Sub

    Private Sub frmCalculationProgressDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        With Me
            .Cursor = Cursors.WaitCursor
            ' These styles paint the form through an off-screen buffer and skip separate
            ' background erasing, which reduces flicker during frequent progress updates.
            .SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint Or _
             System.Windows.Forms.ControlStyles.UserPaint Or _
             System.Windows.Forms.ControlStyles.DoubleBuffer, True)
            .UpdateStyles()
        End With

        cmdStop.Visible = Not (sblnHideStopButton)

    End Sub

    Private Sub frmCalculationProgressDialog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Me.Cursor = Cursors.Default
    End Sub

End Class
