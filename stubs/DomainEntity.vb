' Stand-in for BELNOVIK.Core.DomainModel.DomainEntity: the keyed base of the project's DTOs.
Namespace DomainModel
    Public MustInherit Class DomainEntity(Of T)

        Public Overridable Property UniqueID As T

        ''' <summary>
        ''' An entity is transient, not yet stored, while its key is not positive: the DTOs start
        ''' with -1 or 0 until the database numbers them.
        ''' </summary>
        Public Function IsTransient() As Boolean
            Return Comparer(Of T).Default.Compare(UniqueID, Nothing) <= 0
        End Function

    End Class
End Namespace
