' Stand-in for BELNOVIK.Core.Data.Mappers: the mapper contracts and the generic mapper.
Imports System.Data
Imports System.Reflection

Namespace Data.Mappers

    Public Interface IDataMapper
        Function Map(ByVal reader As IDataReader) As Object
    End Interface

    Public Interface IDataMapperFactory
        Function GetMapper(ByVal objectType As Type) As IDataMapper
    End Interface

    ''' <summary>
    ''' Makes a new instance of the type and puts each non-null column into the writable public
    ''' property of the same name, converted to the property's type.
    ''' </summary>
    Public Class GenericMapper
        Implements IDataMapper

        Private ReadOnly m_type As Type

        Public Sub New(ByVal objectType As Type)
            m_type = objectType
        End Sub

        Public Function Map(ByVal reader As IDataReader) As Object Implements IDataMapper.Map
            Dim obj As Object = Activator.CreateInstance(m_type)
            For i As Integer = 0 To reader.FieldCount - 1
                Dim prop As PropertyInfo = m_type.GetProperty(reader.GetName(i), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If prop Is Nothing OrElse prop.GetSetMethod() Is Nothing OrElse reader.IsDBNull(i) Then Continue For
                Dim target As Type = If(Nullable.GetUnderlyingType(prop.PropertyType), prop.PropertyType)
                prop.SetValue(obj, Convert.ChangeType(reader.GetValue(i), target))
            Next
            Return obj
        End Function
    End Class

End Namespace
