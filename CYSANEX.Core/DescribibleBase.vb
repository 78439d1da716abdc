''' <summary>
''' A plain IDescribible: the brief description falls back to the name, the description to the
''' brief one.
''' </summary>
Public Class DescribibleBase
    Implements IDescribible
    ''' <summary>
    ''' The fields keep exactly what was set, and the fallbacks are applied only when reading, so
    ''' setting a field back to "" brings its fallback back.
    ''' </summary>
    Protected intName As String
    Protected intBriefDesc As String
    Protected intDescription As String

    Public Property Name() As String Implements INameable.Name
        Get
            Return intName
        End Get
        Set(ByVal Value As String)
            intName = Value
        End Set
    End Property

    Public Property BriefDescription() As String Implements IDescribible.BriefDescription
        Get
            If intBriefDesc = "" Then Return Name
            Return intBriefDesc
        End Get
        Set(ByVal Value As String)
            intBriefDesc = Value
        End Set
    End Property

    Public Property Description() As String Implements IDescribible.Description
        Get
            ' The fallback chains through BriefDescription: with only Name set to "Pump", both
            ' BriefDescription and Description return "Pump". VB's = treats Nothing as "", so a
            ' field never set falls back too.
            If intDescription = "" Then Return BriefDescription
            Return intDescription
        End Get
        Set(ByVal Value As String)
            intDescription = Value
        End Set
    End Property
End Class
