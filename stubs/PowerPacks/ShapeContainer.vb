' Stand-in for ShapeContainer of Microsoft.VisualBasic.PowerPacks (the Visual Basic Power Packs),
' which cannot be had here. Only what the network designer (004) calls: a container that a
' LineShape joins through its Parent, and Shapes.Remove. It takes no room and no mouse input of
' its own: it draws its visible lines in its parent's Paint event, so the canvas keeps its mouse
' and drag events and DrawToBitmap shows the lines.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms

Namespace Global.Microsoft.VisualBasic.PowerPacks
    Public Class ShapeContainer
        Inherits Control

        Private host As Control

        ''' <summary>The lines of this container; Remove ignores Nothing and lines it does not hold.</summary>
        Public ReadOnly Property Shapes As New List(Of LineShape)

        Public Sub New()
            Size = New Size(0, 0)
            Visible = False
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
            If host IsNot Nothing Then
                RemoveHandler host.Paint, AddressOf DrawLines
                host.Invalidate()
            End If
            host = Parent
            If host IsNot Nothing Then AddHandler host.Paint, AddressOf DrawLines
            MyBase.OnParentChanged(e)
        End Sub

        Private Sub DrawLines(ByVal sender As Object, ByVal e As PaintEventArgs)
            For Each line As LineShape In Shapes
                If line.Visible Then
                    Using pen As New Pen(line.BorderColor, line.BorderWidth)
                        e.Graphics.DrawLine(pen, line.X1, line.Y1, line.X2, line.Y2)
                    End Using
                End If
            Next
        End Sub

        ''' <summary>Repaints the control the lines are drawn on.</summary>
        Friend Sub Redraw()
            If host IsNot Nothing Then host.Invalidate()
        End Sub
    End Class
End Namespace
