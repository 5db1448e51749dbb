' Holds one map page element as a plain record: an identifier, a display name, a description,
' whether it is added to the page, and whether its visibility may be toggled. The only constructor
' sets all five values through the property setters, which store them unchanged.
#Region "MapPageElement"
Class MapPageElement
    Private _id As String
    Private _description As String
    Private _displayName As String
    Private _isAddedToPage As Boolean
    ''' <summary>
    ''' The True initializer runs before the constructor body, which then replaces it with
    ''' canToggleVisibility, so the default never survives construction through the shown
    ''' constructor.
    ''' </summary>
    Private _canVisibilityBeToggled As Boolean = True

    Public Sub New(ByVal elementId As String, ByVal elementDisplayName As String, ByVal elementDescription As String, ByVal isadded As Boolean, ByVal canToggleVisibility As Boolean)
        Me.ID = elementId
        Me.Description = elementDescription
        Me.DisplayName = elementDisplayName
        Me.IsAddedToPage = isadded
        Me.CanVisibilityBeToggled = canToggleVisibility
    End Sub

    Public Property ID() As String
        Get
            Return _id
        End Get
        Set(ByVal value As String)
            _id = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return _displayName
        End Get
        Set(ByVal value As String)
            _displayName = value
        End Set
    End Property

    Public Property IsAddedToPage() As Boolean
        Get
            Return _isAddedToPage
        End Get
        Set(ByVal value As Boolean)
            _isAddedToPage = value
        End Set
    End Property

    Public Property CanVisibilityBeToggled() As Boolean
        Get
            Return _canVisibilityBeToggled
        End Get
        Set(ByVal Value As Boolean)
            _canVisibilityBeToggled = Value
        End Set
    End Property
End Class
#End Region
