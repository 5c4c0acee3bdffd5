' Stand-in for Ralvaria.DatabaseSyncClient.cBaseRequest and its requests cCheckOutRequest, cCheckInRequest
' and cCheckInUniqueRequest: each carries what it is given into the sync queue as key=value lines.

Namespace Ralvaria.DatabaseSyncClient

    Public MustInherit Class cBaseRequest
        Friend ReadOnly m_sType As String
        Friend ReadOnly m_sBody As String

        Protected Sub New(sType As String, lQuantities As List(Of Integer), lItemIds As List(Of Integer), iZoneId As Integer, sEntityType As String, iEntityId As Integer)
            m_sType = sType
            m_sBody = "zone_id=" & iZoneId & vbLf & "item_ids=" & String.Join(",", lItemIds)
            If lQuantities IsNot Nothing Then m_sBody &= vbLf & "quantities=" & String.Join(",", lQuantities)
            If sEntityType IsNot Nothing Then m_sBody &= vbLf & "entity_type=" & sEntityType & vbLf & "entity_id=" & iEntityId
        End Sub
    End Class

    Public Class cCheckOutRequest
        Inherits cBaseRequest
        Public Sub New(lQuantities As List(Of Integer), lItemIds As List(Of Integer), iZoneId As Integer, sEntityType As String, iEntityId As Integer)
            MyBase.New("check_out", lQuantities, lItemIds, iZoneId, sEntityType, iEntityId)
        End Sub
    End Class

    Public Class cCheckInRequest
        Inherits cBaseRequest
        Public Sub New(lQuantities As List(Of Integer), lItemIds As List(Of Integer), iZoneId As Integer, sEntityType As String, iEntityId As Integer)
            MyBase.New("check_in", lQuantities, lItemIds, iZoneId, sEntityType, iEntityId)
        End Sub
    End Class

    Public Class cCheckInUniqueRequest
        Inherits cBaseRequest
        Public Sub New(lItemIds As List(Of Integer), iZoneId As Integer)
            MyBase.New("check_in_unique", Nothing, lItemIds, iZoneId, Nothing, 0)
        End Sub
    End Class

End Namespace
