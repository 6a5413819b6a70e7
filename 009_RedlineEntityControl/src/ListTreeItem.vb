''' <summary>
''' ListTreeItem holds the display and state data for one row of a tree or list, and that row is a
''' layer, an entity or a comment, as chosen at construction. Each property reads or writes its own
''' backing field directly, with no validation and no links between properties. The exceptions are
''' ItemType, which stores the enum as a Byte, and DateCreatedStr, which is a text view of
''' DateCreated. Fields that are never assigned keep their type defaults: False for flags, zero for
''' indexes, Nothing for strings, Color.Empty for Color and Date.MinValue for DateCreated.
''' </summary>
Public Class ListTreeItem
    ''' <summary>
    ''' Holds an Item_Type value as its underlying Byte, and the constructor and the ItemType
    ''' property convert in each direction.
    ''' </summary>
    Private mItemType As Byte
    Private mText As String
    Private mLayer As String
    Private mExpanded As Boolean
    Private mHasEntities As Boolean
    Private mColor As System.Drawing.Color
    Private mHandle As String
    Private mDataIndex As Integer
    Private mColorIndex As Integer
    Private mLayerColorIndex As Integer
    Private mLayerIsVisible As Boolean
    Private mGroupIsVisible As Boolean
    Private mCommentName As String
    Private mSelected As Boolean
    Private mUserName As String
    Private mSymbolName As String
    Private mEnabled As Boolean
    Private mDateCreated As Date
    ''' <summary>
    ''' Numbering starts at 1. Any Byte, such as 0 or 4, still converts back through ItemType and
    ''' comes out as an unnamed enum value rather than an error.
    ''' </summary>
    Enum Item_Type As Byte
        Layer = 1
        Entity = 2
        Comment = 3
    End Enum
    Public Sub New(ByVal ItemType As Item_Type)
        ' Setting the type here means every instance has one from creation, with no need for a
        ' separate ItemType assignment.
        Me.mItemType = CByte(ItemType)
    End Sub
    Public Property DateCreated() As Date
        Get
            Return mDateCreated
        End Get
        Set(ByVal value As Date)
            mDateCreated = value
        End Set
    End Property
    Public Property DateCreatedStr() As String
        Get
            ' Formats with the current culture's short date pattern, so the same date can read
            ' differently on machines with other regional settings.
            Return mDateCreated.ToShortDateString
        End Get
        Set(ByVal Value As String)
            Dim nDate As Date
            ' An unparsable value such as "abc", an empty string or Nothing makes TryParse return
            ' False, so the previous date is kept and no exception is raised.
            If Date.TryParse(Value, nDate) Then mDateCreated = nDate
        End Set
    End Property
    Public Property ItemType() As Item_Type
        Get
            ' Converts the stored Byte back to the enum. Because Item_Type is Byte-based, the
            ' round trip loses nothing.
            Return CType(Me.mItemType, Item_Type)
        End Get
        Set(ByVal Value As Item_Type)
            Me.mItemType = CByte(Value)
        End Set
    End Property
    Public Property CommentName() As String
        Get
            Return mCommentName
        End Get
        Set(ByVal Value As String)
            mCommentName = Value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal value As Boolean)
            mEnabled = value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return Me.mText
        End Get
        Set(ByVal Value As String)
            Me.mText = Value
        End Set
    End Property
    Public Property Handle() As String
        Get
            Return mHandle
        End Get
        Set(ByVal value As String)
            mHandle = value
        End Set
    End Property
    Public Property Layer() As String
        Get
            Return mLayer
        End Get
        Set(ByVal value As String)
            mLayer = value
        End Set
    End Property
    Public Property Expanded() As Boolean
        Get
            Return mExpanded
        End Get
        Set(ByVal value As Boolean)
            mExpanded = value
        End Set
    End Property
    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal value As Boolean)
            mSelected = value
        End Set
    End Property
    Public Property HasEntities() As Boolean
        Get
            Return mHasEntities
        End Get
        Set(ByVal value As Boolean)
            mHasEntities = value
        End Set
    End Property
    Public Property DataIndex() As Integer
        Get
            Return mDataIndex
        End Get
        Set(ByVal value As Integer)
            mDataIndex = value
        End Set
    End Property
    Public Property Color() As System.Drawing.Color
        Get
            Return mColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            mColor = value
        End Set
    End Property
    Public Property ColorIndex() As Integer
        Get
            Return mColorIndex
        End Get
        Set(ByVal value As Integer)
            mColorIndex = value
        End Set
    End Property
    Public Property LayerColorIndex() As Integer
        Get
            Return mLayerColorIndex
        End Get
        Set(value As Integer)
            mLayerColorIndex = value
        End Set
    End Property
    Public Property GroupIsVisible() As Boolean
        Get
            Return mGroupIsVisible
        End Get
        Set(ByVal value As Boolean)
            mGroupIsVisible = value
        End Set
    End Property
    Public Property LayerIsVisible() As Boolean
        Get
            Return mLayerIsVisible
        End Get
        Set(value As Boolean)
            mLayerIsVisible = value
        End Set
    End Property
    Public Property UserName() As String
        Get
            Return mUserName
        End Get
        Set(ByVal value As String)
            mUserName = value
        End Set
    End Property
    Public Property SymbolName() As String
        Get
            Return mSymbolName
        End Get
        Set(ByVal value As String)
            mSymbolName = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        ' Controls that show an object's ToString display the item's Text. The result is Nothing
        ' when Text has never been set.
        Return Me.mText
    End Function
End Class
