' Loads and saves directory people. Read methods query the vwPeople view, which is vwPeople_edit
' for the editable DTO, always with isEnabled=1. Some of them also require showOnGARROLIXWeb=1.
' GetPersonDTO fills an editable DTO from its row and then adds child collections from the
' address, phone, operational-area and media services. Save sends the DTO back through those
' services and the profile and campus services. The group and media lookups build their filter
' text from integer arrays.
Imports System.Data
Imports GARROLIX.Directory.Data
Imports BELNOVIK.Core.Data
Imports BELNOVIK.Core.Data.Mappers
Imports GARROLIX.Directory.DataMappers
Imports GARROLIX.Identity

Namespace Services
Public Class DirectoryPersonService
    Private dao As DBDao = New DaoDirectory()
    ''' <summary>
    ''' Each child service reads or writes its own data for a person. GetPersonDTO and Save are
    ''' built on these instances.
    ''' </summary>
    Private m_address_svc As New DirectoryAddressService()
    Private m_phone_svc As New DirectoryPhoneService()
    Private m_oparea_svc As New OperationalAreaMemberService()
    Private m_media_svc As New DirectoryMediaUserService()
    Private m_profile_svc As New DirectoryProfileService()
    Private m_campus_svc As New DirectoryCampusService()

    ''' <summary>
    ''' This field is ReadOnly, so only the constructor can set it; the constructor replaces the
    ''' Nothing initializer.
    ''' </summary>
    Public ReadOnly MapperFactory As IDataMapperFactory = Nothing

    Public Sub New()
        MapperFactory = New DirectoryMapperFactory()
    End Sub

    ''' <summary>
    ''' The person row is read first. Each child collection is then loaded with the same userID in
    ''' its own query.
    ''' </summary>
    Public Function GetPersonDTO(userID As Integer) As Directory.DTO.DirectoryPersonPersistDTO
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM Directory.[vwPeople_edit] WHERE isEnabled=1 AND userID=@userID;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Dim person As DTO.DirectoryPersonPersistDTO = dao.GetSingle(Of DTO.DirectoryPersonPersistDTO)(cmd, MapperFactory)

        ' Load Addresses
        person.Addresses = m_address_svc.GetByPersonDTO(userID)
        ' Load Phone Numbers
        person.PhoneNumbers = m_phone_svc.GetByPersonDTO(userID)
        ' Load Operational Areas memberships
        person.OperationalAreas = m_oparea_svc.GetByPersonDTO(userID)
        ' Load Media
        person.Media = m_media_svc.GetMediaForPerson(userID)

        Return person
    End Function

    ''' <summary>
    ''' Each part is wrapped together with the person before it is passed on, so the child records
    ''' carry their owner. The parts are saved in order: addresses, phones, operational areas,
    ''' media, profile, campus.
    ''' </summary>
    Public Sub Save(person As DTO.DirectoryPersonPersistDTO)
        m_address_svc.Save(New DirectoryAddressPersistCollection(person, person.Addresses))
        m_phone_svc.Save(New DirectoryPhonePersistCollection(person, person.PhoneNumbers))
        m_oparea_svc.Save(New OperationalAreaMemberPersistCollection(person, person.OperationalAreas))
        m_media_svc.Save(New DirectoryMediaUserDTO(person))
        m_profile_svc.Save(New DTO.DirectoryProfilePersistDTO(person))
        m_campus_svc.Save(New DTO.DirectoryCampusPersistDTO(person))
    End Sub

    ''' <summary>
    ''' This lookup is by numeric userID. The overload at GetPerson(String) looks up by account name
    ''' and applies the same enabled filter.
    ''' </summary>
    Public Function GetPerson(userID As Integer) As DirectoryPerson
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM Directory.[vwPeople] WHERE isEnabled=1 AND userID=@userID;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Return dao.GetSingle(Of DirectoryPerson)(cmd, MapperFactory)
    End Function

    ''' <summary>
    ''' Same as GetPerson but also requires showOnGARROLIXWeb=1, so people hidden from the web are
    ''' not returned.
    ''' </summary>
    Public Function GetPersonForWeb(userID As Integer) As DirectoryPerson
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM Directory.[vwPeople] WHERE isEnabled=1 AND [showOnGARROLIXWeb]=1 AND userID=@userID;")
        cmd.Parameters.Add(dao.CreateParameter("@userID", userID))
        Return dao.GetSingle(Of DirectoryPerson)(cmd, MapperFactory)
    End Function

    ''' <summary>
    ''' The account-name parameter is created with a declared size of 255.
    ''' </summary>
    Public Function GetPerson(sAMAccountName As String) As DirectoryPerson
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM Directory.[vwPeople] WHERE isEnabled=1 AND sAMAccountName=@sAMAccountName;")
        cmd.Parameters.Add(dao.CreateParameter("@sAMAccountName", sAMAccountName, 255, False))
        Return dao.GetSingle(Of DirectoryPerson)(cmd, MapperFactory)
    End Function

    Public Function GetPersonForWeb(sAMAccountName As String) As DirectoryPerson
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT * FROM Directory.[vwPeople] WHERE isEnabled=1 AND [showOnGARROLIXWeb]=1 AND sAMAccountName=@sAMAccountName;")
        cmd.Parameters.Add(dao.CreateParameter("@sAMAccountName", sAMAccountName, 255, False))
        Return dao.GetSingle(Of DirectoryPerson)(cmd, MapperFactory)
    End Function

    ''' <summary>
    ''' Wraps the single ID in a one-element array and uses the array overload.
    ''' </summary>
    Public Function GetPeopleByGroup(groupID As Integer) As IList(Of DirectoryPerson)
        Return GetPeopleByGroup(New Integer() {groupID})
    End Function
    ''' <summary>
    ''' Returns every enabled, web-visible person, sorted by last name, then first name.
    ''' </summary>
    Public Function GetTaylorHall() As IList(Of DirectoryPerson)
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT dir.* FROM Directory.[vwPeople] AS dir WHERE isEnabled=1 AND [showOnGARROLIXWeb]=1 ORDER BY lastname, firstname;")
        Return dao.GetList(Of DirectoryPerson)(cmd, MapperFactory)
    End Function

    Public Function GetPeopleByGroup(groupID As Integer()) As IList(Of DirectoryPerson)
        ' An empty array returns an empty list without running a query. This avoids a "()"
        ' condition, which would not be valid SQL.
        If groupID.Count = 0 Then Return New List(Of DirectoryPerson)()

        ' The placeholder is replaced by text afterwards because the number of OR terms depends on
        ' the array length.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT dir.* FROM Directory.[vwPeople] AS dir WHERE isEnabled=1 AND [showOnGARROLIXWeb]=1 AND ###GROUPID### ORDER BY lastname, firstname;")
        Dim idList As String = String.Empty
        ' For {2, 5}, idList grows to " web_groupID=2 OR  web_groupID=5", and the placeholder
        ' becomes "( web_groupID=2 OR  web_groupID=5)". The values are Integers, so only their
        ' decimal digits enter the SQL text.
        For Each id As Integer In groupID
            If Not String.IsNullOrEmpty(idList) Then idList += " OR "
            idList += " web_groupID=" & id
        Next
        cmd.CommandText = cmd.CommandText.Replace("###GROUPID###", "(" & idList & ")")
        Return dao.GetList(Of DirectoryPerson)(cmd, MapperFactory)
    End Function

    Public Function GetPeopleByMedia(mediaID As Integer()) As IList(Of DirectoryPerson)
        ' An empty array returns an empty list without querying, for the same reason as in
        ' GetPeopleByGroup.
        If mediaID.Count = 0 Then Return New List(Of DirectoryPerson)()

        ' Unlike the group query, this does not filter on showOnGARROLIXWeb. The join gives one
        ' row per matching media_users row, so a person linked to several of the listed media
        ' appears once for each.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT dir.* FROM Directory.[vwPeople] AS dir INNER JOIN Directory.media_users AS media ON dir.userID = media.userID WHERE isEnabled=1 AND ###MEDIAID### ORDER BY lastname, firstname;")
        Dim idList As String = String.Empty
        ' Builds the OR list the same way as the group lookup. For {8} the filter becomes "(
        ' media.mediaID=8)".
        For Each id As Integer In mediaID
            If Not String.IsNullOrEmpty(idList) Then idList += " OR "
            idList += " media.mediaID=" & id
        Next
        cmd.CommandText = cmd.CommandText.Replace("###MEDIAID###", "(" & idList & ")")
        Return dao.GetList(Of DirectoryPerson)(cmd, MapperFactory)
    End Function
    ''' <summary>
    ''' Single-ID form that delegates to the array overload.
    ''' </summary>
    Public Function GetPeopleByMedia(mediaID As Integer) As IList(Of DirectoryPerson)
        Return GetPeopleByMedia(New Integer() {mediaID})
    End Function

    Public Function GetPeopleByResearch(topicID As Integer) As IList(Of DirectoryPerson)
        ' The join gives one row per Research.people match for the topic. Results are further
        ' limited to people whose web_groupID is 1.
        Dim cmd As IDbCommand = dao.GetDbCommand("SELECT dir.* FROM Directory.[vwPeople] AS dir INNER JOIN Research.people AS res ON dir.userID = res.userID WHERE isEnabled=1 AND [showOnGARROLIXWeb]=1 AND topicID=@topicID AND dir.web_groupID=1 ORDER BY lastname, firstname;")
        cmd.Parameters.Add(dao.CreateParameter("@topicID", topicID))
        Return dao.GetList(Of DirectoryPerson)(cmd, MapperFactory)
    End Function
End Class
End Namespace
