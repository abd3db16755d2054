''' <summary>
''' Typed collection of standard bracing panels built on a Segments list; the list-style members
''' pass their calls straight to that list.
''' </summary>
Public Class IRCStandardBracingPanels
    Implements IEnumerable
    Private _bracingPanels As Segments = Segments.GetInstance

    Private Sub New()

    End Sub

    Public Shared Function getInstance() As IRCStandardBracingPanels
        Return New IRCStandardBracingPanels
    End Function
    Default Public Property item(ByVal index As Integer) As IIRCStandardBracingPanel
        Get
            ' Items are cast to the concrete IRCStandardBracingPanel class, so only objects from
            ' IRCStandardBracingPanel.getInstance can be read back through this indexer.
            Return CType(_bracingPanels.item(index), IRCStandardBracingPanel)
        End Get
        Set(ByVal Value As IIRCStandardBracingPanel)
            _bracingPanels.item(index) = Value
        End Set
    End Property
    Public Sub add(ByVal Item As IIRCStandardBracingPanel)
        _bracingPanels.add(Item)
    End Sub
    Public Sub clear()
        _bracingPanels.clear()
    End Sub
    Public Function count() As Integer
        Return _bracingPanels.count
    End Function
    Public Sub remove(ByVal Item As IIRCStandardBracingPanel)
        _bracingPanels.remove(Item)
    End Sub
    Public Sub removeAt(ByVal index As Integer)
        _bracingPanels.removeAt(index)
    End Sub
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _bracingPanels.GetEnumerator

    End Function
    Public Function TotalLength() As Single
        ' Adds up each panel's length and skips the gaps between panels, so panels from 0 to 4 and
        ' from 10 to 14 give 8.
        Return _bracingPanels.TotalLength()
    End Function

End Class
