' Builds a WebPersonPersistDTO from one data reader row. It copies the user ID, names and account
' name, e-mail, the photo and its visibility flags, and profile text such as interests, narrative,
' education, office hours, leave status and a scholar profile. Map runs InitializeMapper on its
' first call, which asks PopulateOrdinals to turn every column name into a cached position. Later
' calls read straight from those positions. Each property is filled only for a non-NULL column, so
' the DTO keeps its starting values for the rest.
Imports System.Data.Common
Imports BELNOVIK.Core.DomainModel
Imports GARROLIX.Directory.DTO


Namespace DataMappers

    Public Class WebPersonPersistDTOMapper
        Implements BELNOVIK.Core.Data.Mappers.IDataMapper

        ''' <summary>
        ''' Set only once PopulateOrdinals returns, so if any column is missing from the first
        ''' reader, the lookup is retried on the next Map call.
        ''' </summary>
        Private m_isInitialized As Boolean

        ''' <summary>
        ''' Zero-based positions fixed by the first reader; e.g. if that reader has mail at column
        ''' 6, every later row's Email comes from column 6, even when another reader orders its
        ''' columns differently.
        ''' </summary>
        Private m_ordinal_userID As Integer

        Private m_ordinal_photoID As Integer
        Private m_ordinal_showPhoto As Integer
        Private m_ordinal_showEmail As Integer

        Private m_ordinal_lastName As Integer
        Private m_ordinal_firstName As Integer
        Private m_ordinal_middleName As Integer
        Private m_ordinal_displayName As Integer
        Private m_ordinal_sAMAccountName As Integer
        Private m_ordinal_mail As Integer

        Private m_ordinal_interests As Integer
        Private m_ordinal_personalWeb As Integer
        Private m_ordinal_narrative As Integer
        Private m_ordinal_education As Integer
        Private m_ordinal_officeHours As Integer
        Private m_ordinal_onLeave As Integer
        Private m_ordinal_google_scholar As Integer
        ''' <summary>
        ''' Ordinals are not resolved here because no reader is available yet; the first Map call
        ''' resolves them.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_isInitialized = False
        End Sub
        Private Sub InitializeMapper(ByVal reader As System.Data.IDataReader)
            PopulateOrdinals(reader)
            m_isInitialized = True
        End Sub
        ''' <summary>
        ''' Every named column must be in the result set, even when all its values are NULL, because
        ''' GetOrdinal fails on an absent name.
        ''' </summary>
        Public Sub PopulateOrdinals(ByVal reader As System.Data.IDataReader)
            m_ordinal_userID = reader.GetOrdinal("userID")

            m_ordinal_lastName = reader.GetOrdinal("lastName")
            m_ordinal_firstName = reader.GetOrdinal("firstName")
            m_ordinal_middleName = reader.GetOrdinal("middleName")
            m_ordinal_displayName = reader.GetOrdinal("displayName")
            m_ordinal_sAMAccountName = reader.GetOrdinal("sAMAccountName")
            m_ordinal_mail = reader.GetOrdinal("mail")

            m_ordinal_photoID = reader.GetOrdinal("photoID")
            m_ordinal_showPhoto = reader.GetOrdinal("showPhoto")
            m_ordinal_showEmail = reader.GetOrdinal("showEmail")

            m_ordinal_interests = reader.GetOrdinal("interests")
            m_ordinal_personalWeb = reader.GetOrdinal("personalWeb")
            m_ordinal_narrative = reader.GetOrdinal("narrative")
            m_ordinal_education = reader.GetOrdinal("education")
            m_ordinal_officeHours = reader.GetOrdinal("officeHours")
            m_ordinal_onLeave = reader.GetOrdinal("onLeave")
            m_ordinal_google_scholar = reader.GetOrdinal("google_scholar")
        End Sub
        ''' <summary>
        ''' Reads only the current row of a reader the caller has already advanced, and returns a
        ''' new DTO each call, typed as Object.
        ''' </summary>
        Public Overloads Function Map(ByVal reader As System.Data.IDataReader) As Object Implements BELNOVIK.Core.Data.Mappers.IDataMapper.Map
            If Not m_isInitialized Then
                InitializeMapper(reader)
            End If

            Dim person As New WebPersonPersistDTO
            With person
                If Not reader.IsDBNull(m_ordinal_userID) Then
                    .UserID = reader.GetInt32(m_ordinal_userID)
                End If

                If Not reader.IsDBNull(m_ordinal_lastName) Then
                    .LastName = reader.GetString(m_ordinal_lastName)
                End If
                If Not reader.IsDBNull(m_ordinal_firstName) Then
                    .FirstName = reader.GetString(m_ordinal_firstName)
                End If
                If Not reader.IsDBNull(m_ordinal_middleName) Then
                    .MiddleName = reader.GetString(m_ordinal_middleName)
                End If
                If Not reader.IsDBNull(m_ordinal_displayName) Then
                    .DisplayName = reader.GetString(m_ordinal_displayName)
                End If
                If Not reader.IsDBNull(m_ordinal_sAMAccountName) Then
                    ' The sAMAccountName column fills Username. The interests column below fills
                    ' Interests, unlike the grad mappers, which put it in Fields.
                    .Username = reader.GetString(m_ordinal_sAMAccountName)
                End If

                If Not reader.IsDBNull(m_ordinal_interests) Then
                    .Interests = reader.GetString(m_ordinal_interests)
                End If
                If Not reader.IsDBNull(m_ordinal_personalWeb) Then
                    .personalWeb = reader.GetString(m_ordinal_personalWeb)
                End If
                If Not reader.IsDBNull(m_ordinal_narrative) Then
                    .Narrative = reader.GetString(m_ordinal_narrative)
                End If
                If Not reader.IsDBNull(m_ordinal_education) Then
                    .Education = reader.GetString(m_ordinal_education)
                End If
                If Not reader.IsDBNull(m_ordinal_officeHours) Then
                    .OfficeHours = reader.GetString(m_ordinal_officeHours)
                End If
                If Not reader.IsDBNull(m_ordinal_onLeave) Then
                    ' onLeave is read with GetString, so the column must hold text.
                    .OnLeave = reader.GetString(m_ordinal_onLeave)
                End If
                If Not reader.IsDBNull(m_ordinal_google_scholar) Then
                    .GoogleScholar = reader.GetString(m_ordinal_google_scholar)
                End If
                If Not reader.IsDBNull(m_ordinal_mail) Then
                    .Email = reader.GetString(m_ordinal_mail)
                End If

                If Not reader.IsDBNull(m_ordinal_photoID) Then
                    ' photoID is read as a 32-bit integer, and showPhoto and showEmail below as
                    ' booleans, so these columns' stored types must match.
                    .PhotoID = reader.GetInt32(m_ordinal_photoID)
                End If

                If Not reader.IsDBNull(m_ordinal_personalWeb) Then
                    .personalWeb = reader.GetString(m_ordinal_personalWeb)
                End If

                If Not reader.IsDBNull(m_ordinal_showPhoto) Then
                    .showPhoto = reader.GetBoolean(m_ordinal_showPhoto)
                End If
                If Not reader.IsDBNull(m_ordinal_showEmail) Then
                    .showEmail = reader.GetBoolean(m_ordinal_showEmail)
                End If
            End With

            Return person
        End Function

    End Class
End Namespace
