' Stand-in for LineShape of Microsoft.VisualBasic.PowerPacks (the Visual Basic Power Packs),
' which cannot be had here. Only what the network designer (004) calls: the end points, colour,
' width, name and visibility of a straight line, drawn by the ShapeContainer it joins through
' Parent. Each change repaints the canvas.
Imports System.Drawing

Namespace Global.Microsoft.VisualBasic.PowerPacks
    Public Class LineShape
        Private container As ShapeContainer
        Private x1v, x2v, y1v, y2v As Integer
        Private colour As Color = Color.Black
        Private width As Integer = 1
        Private shown As Boolean = True

        Public Property Name As String

        ''' <summary>Joining a container adds the line to its Shapes.</summary>
        Public Property Parent As ShapeContainer
            Get
                Return container
            End Get
            Set(ByVal value As ShapeContainer)
                If container IsNot Nothing Then container.Shapes.Remove(Me)
                container = value
                If container IsNot Nothing Then container.Shapes.Add(Me)
                Redraw()
            End Set
        End Property

        Public Property X1 As Integer
            Get
                Return x1v
            End Get
            Set(ByVal value As Integer)
                x1v = value
                Redraw()
            End Set
        End Property

        Public Property X2 As Integer
            Get
                Return x2v
            End Get
            Set(ByVal value As Integer)
                x2v = value
                Redraw()
            End Set
        End Property

        Public Property Y1 As Integer
            Get
                Return y1v
            End Get
            Set(ByVal value As Integer)
                y1v = value
                Redraw()
            End Set
        End Property

        Public Property Y2 As Integer
            Get
                Return y2v
            End Get
            Set(ByVal value As Integer)
                y2v = value
                Redraw()
            End Set
        End Property

        Public Property BorderColor As Color
            Get
                Return colour
            End Get
            Set(ByVal value As Color)
                colour = value
                Redraw()
            End Set
        End Property

        Public Property BorderWidth As Integer
            Get
                Return width
            End Get
            Set(ByVal value As Integer)
                width = value
                Redraw()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return shown
            End Get
            Set(ByVal value As Boolean)
                shown = value
                Redraw()
            End Set
        End Property

        ''' <summary>Draws this line after the other lines of its container.</summary>
        Public Sub BringToFront()
            If container IsNot Nothing AndAlso container.Shapes.Remove(Me) Then container.Shapes.Add(Me)
            Redraw()
        End Sub

        Private Sub Redraw()
            If container IsNot Nothing Then container.Redraw()
        End Sub
    End Class
End Namespace
