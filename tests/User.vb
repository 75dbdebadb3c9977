''' <summary>
''' Stands for the person at the screen: every 50 ms it presses the named button of each visible
''' open form of the named type, or closes the form when no button is named.
''' </summary>
Friend Class User
    Implements IDisposable

    Private ReadOnly _timer As New Timer With {.Interval = 50}

    Public Sub New(formTypeName As String, Optional buttonName As String = Nothing)
        AddHandler _timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.Visible AndAlso f.GetType().Name = formTypeName Then
                        If buttonName Is Nothing Then f.Close() Else CType(f.Controls(buttonName), Button).PerformClick()
                    End If
                Next
            End Sub
        _timer.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub

End Class
