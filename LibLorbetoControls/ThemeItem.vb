''' <summary>
''' Stores one named colour entry with an ID, a description and a foreground flag. The constructor
''' copies the given colour into both Color and DefaultColor, so Color can change later while
''' DefaultColor keeps the starting value. NamePlusDesc joins Name and Desc with " - ", so Back and
''' Window give "Back - Window".
''' </summary>
Public Class ThemeItem
    Public ID As Integer
    Private _Name As String
    Public IsFG As Boolean
    Public Color As Color
    Public DefaultColor As Color
    Private _Desc As String

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
        End Set
    End Property

    Public ReadOnly Property NamePlusDesc As String
        Get
            Return Name & " - " & Desc
        End Get
    End Property


    Public Property Desc As String
        Get
            Return _Desc
        End Get
        Set(value As String)
            _Desc = value
        End Set
    End Property

    Public Sub New(ByVal NextID As Integer, ByVal MyName As String, ByVal MyDesc As String, ByVal MyColor As Color, ByVal IsForeground As Boolean)
        ID = NextID
        Name = MyName
        Color = MyColor
        IsFG = IsForeground
        DefaultColor = MyColor
        Desc = MyDesc
    End Sub
End Class
