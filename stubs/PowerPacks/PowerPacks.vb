' Stand-in for the Visual Basic PowerPacks shapes (Microsoft.VisualBasic.PowerPacks), which no
' registry serves here. Only what OneClik uses: a ShapeContainer that draws its shapes on its
' parent's surface and takes no mouse input, and a RectangleShape drawn as an outline.

Public MustInherit Class Shape
    Friend Container As ShapeContainer
    Private mVisible As Boolean = True

    Public Property Name As String
    Public Property BorderColor As Color

    Public Property Visible As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal value As Boolean)
            mVisible = value
            Changed()
        End Set
    End Property

    ' Asks the surface the shape is drawn on to repaint.
    Protected Sub Changed()
        If Container IsNot Nothing AndAlso Container.Parent IsNot Nothing Then Container.Parent.Invalidate()
    End Sub

    Friend MustOverride Sub Draw(ByVal g As Graphics)
End Class

Public Class RectangleShape
    Inherits Shape
    Private mBounds As Rectangle

    Public Property BackColor As Color
    Public Property FillColor As Color

    Public Property Left As Integer
        Get
            Return mBounds.X
        End Get
        Set(ByVal value As Integer)
            mBounds.X = value
            Changed()
        End Set
    End Property

    Public Property Top As Integer
        Get
            Return mBounds.Y
        End Get
        Set(ByVal value As Integer)
            mBounds.Y = value
            Changed()
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return mBounds.Width
        End Get
        Set(ByVal value As Integer)
            mBounds.Width = value
            Changed()
        End Set
    End Property

    Public Property Height As Integer
        Get
            Return mBounds.Height
        End Get
        Set(ByVal value As Integer)
            mBounds.Height = value
            Changed()
        End Set
    End Property

    Public Property Location As Point
        Get
            Return mBounds.Location
        End Get
        Set(ByVal value As Point)
            mBounds.Location = value
            Changed()
        End Set
    End Property

    Public Property Size As Size
        Get
            Return mBounds.Size
        End Get
        Set(ByVal value As Size)
            mBounds.Size = value
            Changed()
        End Set
    End Property

    Friend Overrides Sub Draw(ByVal g As Graphics)
        Using p As New Pen(BorderColor)
            g.DrawRectangle(p, mBounds)
        End Using
    End Sub
End Class

Public Class ShapeCollection
    Inherits List(Of Shape)
    Private ReadOnly Owner As ShapeContainer

    Friend Sub New(ByVal owner As ShapeContainer)
        Me.Owner = owner
    End Sub

    Public Shadows Sub AddRange(ByVal shapes As Shape())
        For Each s As Shape In shapes
            s.Container = Owner
            Add(s)
        Next
    End Sub
End Class

''' <summary>
''' Hidden, so the mouse goes to the parent; its shapes are drawn in the parent's Paint.
''' </summary>
Public Class ShapeContainer
    Inherits Control
    Public ReadOnly Property Shapes As ShapeCollection

    Public Sub New()
        Shapes = New ShapeCollection(Me)
        Visible = False
    End Sub

    Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
        MyBase.OnParentChanged(e)
        If Parent IsNot Nothing Then AddHandler Parent.Paint, AddressOf PaintShapes
    End Sub

    Private Sub PaintShapes(ByVal sender As Object, ByVal e As PaintEventArgs)
        For Each s As Shape In Shapes
            If s.Visible Then s.Draw(e.Graphics)
        Next
    End Sub
End Class
