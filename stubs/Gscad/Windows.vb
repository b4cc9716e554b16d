' Stand-in for GstarCAD's Gssoft.Gscad.Windows (a CAD system, not rebuilt): a PaletteSet is a plain window
' holding the controls added to it. Closing it only hides it, as a palette does, so it can be shown again.
Imports System.Windows.Forms

Namespace Gssoft.Gscad.Windows

    Public Class PaletteSet
        Private ReadOnly window As New Form()

        Public Sub New(name As String)
            window.Text = name
            AddHandler window.FormClosing,
                Sub(sender, e)
                    If e.CloseReason = CloseReason.UserClosing Then
                        e.Cancel = True
                        window.Hide()
                    End If
                End Sub
        End Sub

        Public Sub Add(name As String, control As Control)
            window.ClientSize = control.Size
            control.Dock = DockStyle.Fill
            window.Controls.Add(control)
        End Sub

        Public Property Visible As Boolean
            Get
                Return window.Visible
            End Get
            Set(value As Boolean)
                window.Visible = value
            End Set
        End Property
    End Class

End Namespace
