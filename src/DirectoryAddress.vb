' Holds a postal address as five strings set once by the constructor, and serializes them as
' data-contract members. The getters return the stored values, and ToAddressBlock builds a
' multi-line text block from them. The block is computed on each read, so it always reflects the
' current fields.
Imports System.Runtime.Serialization

<DataContract()>
Public Class DirectoryAddress
    Private m_addressline1 As String = ""
    Private m_addressline2 As String = ""
    Private m_city As String = ""
    Private m_state As String = ""
    Private m_zip As String = ""

    ''' <summary>
    ''' Values are stored exactly as given, so Nothing may end up in a field in place of the ""
    ''' defaults. The empty checks in ToAddressBlock still treat such a field as empty.
    ''' </summary>
    Public Sub New(addressLine1 As String, addressLine2 As String, city As String, state As String, zip As String)
        MyBase.New()
        m_addressline1 = addressLine1
        m_addressline2 = addressLine2
        m_city = city
        m_state = state
        m_zip = zip
    End Sub

    <DataMember()>
    Public Property AddressLine1() As String
        Get
            Return m_addressline1
        End Get
        Private Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    <DataMember()>
    Public Property AddressLine2() As String
        Get
            Return m_addressline2
        End Get
        Private Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    <DataMember()>
    Public Property City() As String
        Get
            Return m_city
        End Get
        Private Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    <DataMember()>
    Public Property State() As String
        Get
            Return m_state
        End Get
        Private Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    <DataMember()>
    Public Property Zip() As String
        Get
            Return m_zip
        End Get
        Private Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property

    <DataMember()>
    Public Property ToAddressBlock() As String
        Get
            ' In Visual Basic, comparing a string to "" is also True for Nothing, so null and
            ' empty parts are skipped in the same way. A line break is added only when text is
            ' already present, so the block never starts with a blank line or holds one. For
            ' example, "1 Main St", "", "Springfield", "IL", "62704" gives "1 Main St" followed by
            ' a line break and "Springfield, IL 62704".
            Dim block As String = ""
            If Not AddressLine1 = "" Then
                block = AddressLine1
            End If
            If Not AddressLine2 = "" Then
                If Not block = "" Then block += vbNewLine
                block += AddressLine2
            End If
            If Not City = "" Then
                If Not block = "" Then block += vbNewLine
                block += City
                ' State and zip are added only inside the City branch, so an address with no city
                ' leaves them out entirely.
                If Not State = "" Then
                    block += ", " + State
                End If
                If Not Zip = "" Then
                    block += " " + Zip
                End If
            End If

            Return block
        End Get
        Private Set(value As String)
            Throw New NotImplementedException
        End Set
    End Property
End Class
