Namespace XMLPost

Partial Public Class XMLPost
    Inherits System.Windows.Forms.Control

    Private components As System.ComponentModel.Container

    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

End Namespace
