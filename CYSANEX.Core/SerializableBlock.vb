Option Strict On
Option Explicit On 
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Runtime.Serialization
<Serializable()> _
Public MustInherit Class SerializableBlock
    Implements ISerializable

    ''' <summary>
    ''' Este Constructor es el que dbe ser Llamado al serializar 
    ''' por las clases que la implementen
    ''' </summary>
    ''' <param name="info">Objeto que contiene los tipos serilizados</param>
    ''' <param name="context">el contexto de la serialización</param>
    ''' <remarks>
    ''' A la hora de deserializar las clases que la implementen 
    ''' deben implementar un constructor Sub New(ByVal info As SerializationInfo, _
    '''                    ByVal context As StreamingContext)
    ''' <para>
    '''  que se encargue de deserializar los miembros</para>
    '''   
    '''  </remarks>
    Public MustOverride Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                                            ByVal context As System.Runtime.Serialization.StreamingContext) _
                                            Implements System.Runtime.Serialization.ISerializable.GetObjectData
    Public Shared Function Serialize(ByVal SerializableObject As Object) As Byte()
        Dim bf As New BinaryFormatter
        Dim ms As New MemoryStream

        bf.AssemblyFormat = Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        bf.TypeFormat = Runtime.Serialization.Formatters.FormatterTypeStyle.TypesWhenNeeded
        bf.Serialize(ms, SerializableObject)
        Return ms.GetBuffer
    End Function
    Public Shared Function Serialize(ByVal SerBlock As SerializableBlock) As Byte()
        Return SerializableBlock.Serialize(CType(SerBlock, Object))
    End Function
    Public Shared Function DeSerialize(ByVal B() As Byte) As SerializableBlock
        Dim bf As New BinaryFormatter
        Dim mm As New MemoryStream(B, 0, B.Length)

        bf.AssemblyFormat = Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        bf.TypeFormat = Runtime.Serialization.Formatters.FormatterTypeStyle.TypesWhenNeeded
        Return CType(bf.Deserialize(mm), SerializableBlock)
    End Function
    Sub New()

    End Sub
End Class
