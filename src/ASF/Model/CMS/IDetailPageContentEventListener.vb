' Keeps an item's display state current on insert and update, since both events run one shared
' routine. That routine recomputes visibility from the item's readiness and derives a friendly URL
' name from the item's text when none is set.
Imports CALRIBEX.ASF.Model.Attribute
Imports CALRIBEX.ASF.Security

Namespace ASF.Model.CMS
Public Class IDetailPageContentEventListener
    Inherits EntityEventListener(Of IPublishedContentItem)

    Protected Overrides Sub OnInsert(entity As IPublishedContentItem)
        Update(entity)
    End Sub

    Protected Overrides Sub OnUpdate(entity As IPublishedContentItem, context As UpdateChangeContext)
        Update(entity)
    End Sub

    Private Sub Update(entity As IPublishedContentItem)
        ' Runs on every save, so a visibility value assigned directly is replaced by the readiness
        ' result.
        entity.IsVisible = entity.IsReadyForDisplay()
        'If Custom FriendlyUrlName not set manually generate
        If String.IsNullOrEmpty(entity.FriendlyUrlName) Then
            entity.FriendlyUrlName = CALRIBEX.Umbraco.LANVAROWebsiteHelper.GenerateFriendlyUrlName(entity.ToString)
        End If
    End Sub

End Class
End Namespace
