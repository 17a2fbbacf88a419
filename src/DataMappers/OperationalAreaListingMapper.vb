Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO


Namespace DataMappers
    ''' <summary>
    ''' copy of new listing mapper, changing the name and from publicly visible to private
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class OperationalAreaListingMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Obtained once in the constructor and shared by every Map call on this instance.
        ''' </summary>
        Private ReadOnly Mapper As BELNOVIK.Core.Data.Mappers.IDataMapper

        Public Sub New()

            Me.Mapper = New DirectoryMapperFactory().GetMapper(GetType(OperationalArea))
        End Sub

        Public Function Map(reader As IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            ' DirectCast throws InvalidCastException if the inner mapper returns anything other
            ' than an OperationalArea.
            Return New OperationalAreaListing(DirectCast(Me.Mapper.Map(reader), OperationalArea))
        End Function
    End Class
End Namespace
