' Chooses which row mapper to use for a requested result type. GetMapper compares the type's
' simple name, without its namespace, against each known type. It builds a new mapper instance on
' every call, so the position cache each mapper keeps lasts only as long as the caller holds that
' instance. Types not listed fall through to the core library's GenericMapper, which is handed the
' type itself.
Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.DataMappers
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers

    Public Class DirectoryMapperFactory
        Implements IDataMapperFactory

        ''' <summary>
        ''' Matching is on Type.Name, so two types with the same short name in different namespaces
        ''' get the same mapper, and the first matching Case wins.
        ''' </summary>
        Public Function GetMapper(ByVal objectType As Type) As IDataMapper Implements IDataMapperFactory.GetMapper

            Dim mapper As IDataMapper
            Select Case objectType.Name
                Case GetType(DirectoryMedia).Name
                    mapper = New DirectoryMediaMapper()

                ' The empty prefix makes this mapper read unprefixed columns: city, state,
                ' postalcode, addressline1 and addressline2, not the office_ versions.
                Case GetType(DirectoryAddress).Name
                    mapper = New DirectoryAddressOfficeMapper("")

                Case GetType(DirectoryAddressPersistDTO).Name
                    mapper = New DirectoryAddressPersistDTOMapper()

                Case GetType(DirectoryAddressTypeDTO).Name
                    mapper = New DirectoryAddressTypeDTOMapper()

                Case GetType(DirectoryGroupKioskList).Name
                    mapper = New DirectoryGroupKioskListMapper()

                Case GetType(DirectoryPerson).Name
                    mapper = New DirectoryPersonMapper()

                Case GetType(DirectoryPersonKiosk).Name
                    mapper = New DirectoryPersonKioskMapper()

                Case GetType(DirectoryPersonKioskPhoto).Name
                    mapper = New DirectoryPersonKioskPhotoMapper()

                Case GetType(DirectoryPersonKioskList).Name
                    mapper = New DirectoryPersonKioskListMapper()

                Case GetType(DirectoryPersonMedia).Name
                    mapper = New DirectoryPersonMediaMapper()

                Case GetType(DirectoryPersonPersistDTO).Name
                    mapper = New DirectoryPersonPersistDTOMapper()

                Case GetType(DirectoryPhotoGroupKioskList).Name
                    mapper = New DirectoryPhotoGroupKioskListMapper()

                Case GetType(DirectoryPhonePersistDTO).Name
                    mapper = New DirectoryPhonePersistDTOMapper()

                Case GetType(OperationalArea).Name
                    mapper = New OperationalAreaMapper()

                Case GetType(OperationalAreaListing).Name
                    mapper = New OperationalAreaListingMapper()

                Case GetType(OperationalAreaMemberPersistDTO).Name
                    mapper = New OperationalAreaMemberPersistDTOMapper()

                Case GetType(WebAffiliationPersistDTO).Name
                    mapper = New WebAffiliationPersistDTOMapper()

                Case GetType(WebGroup).Name
                    mapper = New WebGroupMapper()

                Case GetType(WebGroupMemberPersistDTO).Name
                    mapper = New WebGroupMemberPersistDTOMapper()

                Case GetType(WebLinkPersistDTO).Name
                    mapper = New WebLinkPersistDTOMapper()

                ' Rows for WebLinkDTO are read by WebInformationLinkDTOMapper, so changes to that
                ' type's columns belong in that mapper.
                Case GetType(WebLinkDTO).Name
                    mapper = New WebInformationLinkDTOMapper()

                Case GetType(WebPersonPersistDTO).Name
                    mapper = New WebPersonPersistDTOMapper()

                Case GetType(USStateBrief).Name
                    mapper = New USStateBriefMapper

                Case GetType(USStateDTO).Name
                    mapper = New USStateDTOMapper

                Case GetType(WebGradPersonPersistDTO).Name
                    mapper = New WebGradPersonPersistDTOMapper

                Case GetType(WebGradPerson).Name
                    mapper = New WebGradPersonMapper

                Case GetType(WebInformationDetail).Name
                    mapper = New WebInformationDetailMapper

                Case GetType(WebInformationGradDetail).Name
                    mapper = New WebInformationGradDetailMapper

                Case GetType(GradDegree).Name
                    mapper = New GradDegreeMapper

                ' Any type without a dedicated case here is handled by a GenericMapper built for
                ' objectType.
                Case Else
                    mapper = New BELNOVIK.Core.Data.Mappers.GenericMapper(objectType)
            End Select

            Return mapper
        End Function
    End Class

End Namespace
