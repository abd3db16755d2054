''' <summary>
''' Wraps a Segments list as a typed collection of alternate bracing panels; add, remove, count,
''' enumeration and total length are passed straight to that list.
''' </summary>
Public Class AlternateBracingPanels
    Implements IEnumerable
    Private _bracingPanels As Segments = Segments.GetInstance

    Private Sub New()

    End Sub

    Public Shared Function getInstance() As AlternateBracingPanels
        Return New AlternateBracingPanels
    End Function
    Default Public Property item(ByVal index As Integer) As IAlternateBracingPanel
        Get
            ' Items are cast to the concrete AlternateBracingPanel class, so reading back any
            ' other IAlternateBracingPanel implementation stored through add or the setter throws
            ' InvalidCastException.
            Return CType(_bracingPanels.item(index), AlternateBracingPanel)
        End Get
        Set(ByVal Value As IAlternateBracingPanel)
            _bracingPanels.item(index) = Value
        End Set
    End Property
    Public Sub add(ByVal Item As IAlternateBracingPanel)
        _bracingPanels.add(Item)
    End Sub
    Public Sub clear()
        _bracingPanels.clear()
    End Sub
    Public Function count() As Integer
        Return _bracingPanels.count
    End Function
    Public Sub remove(ByVal Item As AlternateBracingPanel)
        _bracingPanels.remove(Item)
    End Sub
    Public Sub removeAt(ByVal index As Integer)
        _bracingPanels.removeAt(index)
    End Sub
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _bracingPanels.GetEnumerator

    End Function
    Public Function TotalLength() As Single
        ' Sums EndX minus StartX over the panels and leaves out gaps between them; an empty
        ' collection gives 0.
        Return _bracingPanels.TotalLength()
    End Function

End Class
