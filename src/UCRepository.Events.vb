Partial Class UCRepository
    Inherits System.Windows.Forms.UserControl

#Region "Events"

#Region "RepositoryItemSelected"
#End Region 'RepositoryItemSelected
#End Region 'Events

End Class
