' Stand-in for Microsoft.VisualBasic.PowerPacks: ShapeContainer, OvalShape and LineShape, as FrmOscillo (012) and its layout use them.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public Enum BackStyle
    Transparent = 0
    Opaque = 1
End Enum

' Une forme dessinée par le ShapeContainer qui la tient
Public MustInherit Class Shape
    Inherits Component

    Private _BorderColor As Color = SystemColors.WindowText
    Private _BorderWidth As Integer = 1
    Public Property Name As String
    Public Property Parent As ShapeContainer

    Public Property BorderColor As Color
        Get
            Return _BorderColor
        End Get
        Set(value As Color)
            _BorderColor = value
            Invalidate()
        End Set
    End Property

    Public Property BorderWidth As Integer
        Get
            Return _BorderWidth
        End Get
        Set(value As Integer)
            _BorderWidth = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Invalidate is protected here, so only the property setters call it; PowerPacks makes
    ''' Shape.Invalidate public, so outside code can call it there.
    ''' </summary>
    Protected Sub Invalidate()
        If Parent IsNot Nothing Then Parent.Invalidate()
    End Sub

    Public Sub Refresh()
        If Parent IsNot Nothing Then Parent.Refresh()
    End Sub

    Protected Friend MustOverride Sub Draw(g As Graphics)
End Class

Public Class OvalShape
    Inherits Shape

    Private _BackColor As Color = SystemColors.Control
    Private _BackStyle As BackStyle = BackStyle.Transparent
    Private _Location As Point
    Private _Size As New Size(75, 23)

    Public Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(value As Color)
            _BackColor = value
            Invalidate()
        End Set
    End Property

    Public Property BackStyle As BackStyle
        Get
            Return _BackStyle
        End Get
        Set(value As BackStyle)
            _BackStyle = value
            Invalidate()
        End Set
    End Property

    Public Property Location As Point
        Get
            Return _Location
        End Get
        Set(value As Point)
            _Location = value
            Invalidate()
        End Set
    End Property

    Public Property Size As Size
        Get
            Return _Size
        End Get
        Set(value As Size)
            _Size = value
            Invalidate()
        End Set
    End Property

    Protected Friend Overrides Sub Draw(g As Graphics)
        Dim Zone As New Rectangle(_Location, New Size(_Size.Width - 1, _Size.Height - 1))
        If _BackStyle = BackStyle.Opaque Then
            Using Pinceau As New SolidBrush(_BackColor)
                g.FillEllipse(Pinceau, Zone)
            End Using
        End If
        Using Crayon As New Pen(BorderColor, BorderWidth)
            g.DrawEllipse(Crayon, Zone)
        End Using
    End Sub
End Class

Public Class LineShape
    Inherits Shape

    Private _X1, _Y1, _X2, _Y2 As Integer

    Public Property X1 As Integer
        Get
            Return _X1
        End Get
        Set(value As Integer)
            _X1 = value
            Invalidate()
        End Set
    End Property

    Public Property Y1 As Integer
        Get
            Return _Y1
        End Get
        Set(value As Integer)
            _Y1 = value
            Invalidate()
        End Set
    End Property

    Public Property X2 As Integer
        Get
            Return _X2
        End Get
        Set(value As Integer)
            _X2 = value
            Invalidate()
        End Set
    End Property

    Public Property Y2 As Integer
        Get
            Return _Y2
        End Get
        Set(value As Integer)
            _Y2 = value
            Invalidate()
        End Set
    End Property

    Protected Friend Overrides Sub Draw(g As Graphics)
        Using Crayon As New Pen(BorderColor, BorderWidth)
            g.DrawLine(Crayon, _X1, _Y1, _X2, _Y2)
        End Using
    End Sub
End Class

Public Class ShapeCollection
    Inherits System.Collections.ObjectModel.Collection(Of Shape)

    Private ReadOnly Owner As ShapeContainer

    Public Sub New(Owner As ShapeContainer)
        Me.Owner = Owner
    End Sub

    Public Sub AddRange(Shapes() As Shape)
        For Each S As Shape In Shapes
            Add(S)
        Next
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As Shape)
        MyBase.InsertItem(index, item)
        item.Parent = Owner
        Owner.Invalidate()
    End Sub
End Class

' Le contrôle qui porte et dessine les formes
Public Class ShapeContainer
    Inherits UserControl

    Public ReadOnly Property Shapes As ShapeCollection

    Public Sub New()
        Shapes = New ShapeCollection(Me)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        For I As Integer = Shapes.Count - 1 To 0 Step -1
            Shapes(I).Draw(e.Graphics)
        Next
    End Sub
End Class
