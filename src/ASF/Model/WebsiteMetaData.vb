Namespace ASF.Model
''' <summary>
''' The meta data that a website shows for an entity.
''' </summary>
Public Class WebsiteMetaData
End Class
End Namespace
