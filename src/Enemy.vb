' EnemyBase holds the data that one kind of enemy shares: a name, a source rectangle, a frame
' count and a frame rate. Enemy holds the state of one enemy: its position and size rectangle, its
' speed on each axis and its current frame. An Enemy takes its width and height from the
' SourceRect of the EnemyBase assigned to it.
Imports System.Drawing

Public Class EnemyBase

    Private _name As String

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Private _sourceRect As Rectangle

    Public Property SourceRect() As Rectangle
        Get
            Return _sourceRect
        End Get
        Set(ByVal value As Rectangle)
            _sourceRect = value
        End Set
    End Property

    Private _frameCount As Integer

    Public Property FrameCount() As Integer
        Get
            Return _frameCount
        End Get
        Set(ByVal value As Integer)
            _frameCount = value
        End Set
    End Property


    Private _frameRate As Integer
    Public Property FrameRate() As Integer
        Get
            Return _frameRate
        End Get
        Set(ByVal value As Integer)
            _frameRate = value
        End Set
    End Property

End Class

Public Class Enemy

    ''' <summary>
    ''' Left and Top set the position, and the Base setter sets the size. Nothing else changes this
    ''' rectangle.
    ''' </summary>
    Private _rect As Rectangle
    Public ReadOnly Property Rect() As Rectangle
        Get
            Return _rect
        End Get
    End Property

    Public Property Left() As Integer
        Get
            Return _rect.X
        End Get
        Set(value As Integer)
            ' Rectangle is a structure, so this writes to the field directly. Writing through Rect
            ' would only change a copy.
            _rect.X = value
        End Set
    End Property

    Public Property Top() As Integer
        Get
            Return _rect.Y
        End Get
        Set(value As Integer)
            _rect.Y = value
        End Set
    End Property

    Private _speedx As Single
    Public Property SpeedX() As Single
        Get
            Return _speedx
        End Get
        Set(value As Single)
            _speedx = value
        End Set
    End Property

    Private _speedy As Single
    Public Property SpeedY() As Single
        Get
            Return _speedy
        End Get
        Set(value As Single)
            _speedy = value
        End Set
    End Property


    Private _base As EnemyBase
    Public Property Base() As EnemyBase
        Get
            Return _base
        End Get
        Set(value As EnemyBase)
            ' The value must not be Nothing, because the next line reads its SourceRect. The size
            ' is copied once, so later changes to the base's SourceRect do not resize this enemy.
            _base = value
            _rect.Width = _base.SourceRect.Width
            _rect.Height = _base.SourceRect.Height
        End Set
    End Property

    Private _frame As Single
    Public Property Frame() As Single
        Get
            Return _frame
        End Get
        Set(value As Single)
            ' Stored as a Single without checking it against Base.FrameCount.
            _frame = value
        End Set
    End Property

End Class
