' Contract for content items shown on the site. It has two persisted properties that type and
' instance writers are denied, plus metadata and readiness queries.
Imports CALRIBEX.ASF.Model.Attribute
Imports CALRIBEX.ASF.Security

Namespace ASF.Model.CMS
Public Interface IPublishedContentItem
    Inherits IEntity, INavigatable

    <PersistedState, DeniedPermissions(AuthorizationLevel.TypeWrite Or AuthorizationLevel.InstanceWrite)>
    Property IsVisible() As Boolean

    <PersistedState, DeniedPermissions(AuthorizationLevel.TypeWrite Or AuthorizationLevel.InstanceWrite)>
    Property FriendlyUrlName() As String

    Function GetMetaInfo() As WebsiteMetaData
    ''' <summary>
    ''' The event listener copies this result into IsVisible on each insert and update.
    ''' </summary>
    Function IsReadyForDisplay() As Boolean
End Interface
End Namespace
