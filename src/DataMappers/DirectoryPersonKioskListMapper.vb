' Maps a reader row into the short DirectoryPersonKioskList entry: user ID, the three name parts,
' display name and one office text. Column positions are cached on the first Map call, so later
' readers must use the same positions. Only the first numbered address slot is read for the
' office, unlike the full person mapping that reads every slot.
Imports GARROLIX.Directory.DirectoryConstants
Imports GARROLIX.Directory.DTO
Imports GARROLIX.Directory.DataMappers
Imports System.Data
Imports BELNOVIK.Core.Data.Mappers

Namespace DataMappers

    Public Class DirectoryPersonKioskListMapper
        Implements IDataMapper

        Private m_isInitialized As Boolean = False
        Private m_ordinal_userID As Int32

        Private m_ordinal_lastName As Int32
        Private m_ordinal_firstName As Int32
        Private m_ordinal_middleName As Int32

        Private m_ordinal_displayName As Int32

        Private m_ordinal_office_phone As Int32
        Private m_ordinal_office_addressline1 As Int32

        Private Sub InitializeMapper(ByVal reader As IDataReader)
            PopulateOrdinals(reader)
            ' Do not perform any additional setup unless necessary and known to be cross-platform/cross-database compatible.
            m_isInitialized = True
        End Sub
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_userID = reader.GetOrdinal("userID")

            m_ordinal_lastName = reader.GetOrdinal("lastName")
            m_ordinal_firstName = reader.GetOrdinal("firstName")
            m_ordinal_middleName = reader.GetOrdinal("middleName")

            m_ordinal_displayName = reader.GetOrdinal("displayName")

            ' Only slot 1's first address line is needed, but the reader must still expose a
            ' column named office_addressline1_1 or GetOrdinal throws.
            m_ordinal_office_addressline1 = reader.GetOrdinal("office_addressline1_1")
        End Sub
        Public Function Map(ByVal reader As IDataReader) As Object Implements IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim object_DirectoryPerson As New DirectoryPersonKioskList()
            With object_DirectoryPerson

                ' Null columns are skipped, leaving each property at the value the new object
                ' started with.
                If Not reader.IsDBNull(m_ordinal_userID) Then .UserID = reader.GetInt32(m_ordinal_userID)

                If Not reader.IsDBNull(m_ordinal_lastName) Then .LastName = reader.GetString(m_ordinal_lastName)
                If Not reader.IsDBNull(m_ordinal_firstName) Then .FirstName = reader.GetString(m_ordinal_firstName)
                If Not reader.IsDBNull(m_ordinal_middleName) Then .MiddleName = reader.GetString(m_ordinal_middleName)

                If Not reader.IsDBNull(m_ordinal_displayName) Then .DisplayName = reader.GetString(m_ordinal_displayName)

                ' Build 1.3.2 Special: Stripping " Taylor Hall" from this.Office field in kiosk
                If Not reader.IsDBNull(m_ordinal_office_addressline1) Then .Office = reader.GetString(m_ordinal_office_addressline1).Replace(" Taylor Hall", "")

            End With

            ' Office holds the first address line with every occurrence of the replaced text
            ' removed. String.Replace matches case exactly, so differently cased text stays in
            ' place.
            Return object_DirectoryPerson

        End Function

    End Class

End Namespace
