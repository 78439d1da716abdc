Option Strict On
Option Explicit On 
''' <summary>
''' OnSomeSelected has the (sender, EventArgs) shape of the Selected event, so an implementer can
''' handle it.
''' </summary>
Public Interface ISeleccionable
#Region "Interfases Públicas"
    Property IsSelected() As Boolean
    Sub OnSomeSelected(ByVal sender As Object, _
    ByVal e As EventArgs)
#End Region
End Interface

Public Class Seleccionable
#Region "Membros No Publicos"
    Protected intSelected As Boolean
    ''' <summary>
    ''' Shared by all instances: each constructor call adds one and this class never subtracts, so
    ''' it counts creations, not live objects.
    ''' </summary>
    Protected Shared intCount As Integer
    Protected Shared intSelectedCount As Integer
#End Region
#Region "Eventos Públicos"
    Public Delegate Sub SelectedEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Shared Event Selected As SelectedEventHandler

    Public Delegate Sub AfterDeSelectionEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Shared Event AfterDeSelection As AfterDeSelectionEventHandler

#End Region
#Region "Constructores Públicos"
    Sub New()
        intCount += 1
    End Sub

#End Region
#Region "Propiedades Públicas"
    Public Property IsSelected() As Boolean
        Get
            Return intSelected
        End Get
        Set(ByVal Value As Boolean)
            ' Only a real change moves the tally, so setting True twice counts once; three
            ' selected objects with one then set False leave SelectedCount at 2.
            If Not (intSelected = Value) Then
                intSelected = Value
                If intSelected Then
                    intSelectedCount += 1
                Else
                    intSelectedCount -= 1
                End If
            End If
        End Set
    End Property
    Public Shared ReadOnly Property SelectedCount() As Integer
        Get
            Return intSelectedCount
        End Get
    End Property
    Public Shared ReadOnly Property Count() As Integer
        Get
            Return intCount
        End Get
    End Property
#End Region
#Region "Métodos Públicos (Shared)"
    ''' <summary>
    ''' The IsSelected setter raises nothing, so notification happens here: Selected then
    ''' AfterDeSelection, both with the same sender and arguments.
    ''' </summary>
    Public Shared Sub RaiseSelected(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Selected(sender, e)
        RaiseEvent AfterDeSelection(sender, e)
    End Sub
#End Region
End Class
