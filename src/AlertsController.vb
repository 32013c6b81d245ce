Imports System
Imports DotNetNuke
Imports DotNetNuke.Common.Utilities
Imports DotNetNuke.Data
Imports DotNetNuke.ComponentModel.DataAnnotations
Imports System.Web
Imports System.Web.Caching

''' <summary>
''' Data access for alerts between users. Each call uses its own short-lived DataContext that is
''' disposed before the method returns.
''' </summary>
Public Class AlertsController
    ''' <summary>
    ''' gets all the alerts that are from the sent from and/or sent to and/or is of a specific type
    ''' </summary>
    Public Function GetAlerts(ByVal sentTo As Integer, ByVal sentFrom As Integer, ByVal type As String) As IEnumerable(Of Alerts)
        Using ctx As IDataContext = DataContext.Instance()
            ' The procedure receives these parameters by name, so their order in the array
            ' does not matter. Each name must match the one declared by _CYTEREL_alerts_GetAlerts.
            Dim args(2) As Object
            args(0) = New SqlClient.SqlParameter("@SentTo", sentTo)
            args(1) = New SqlClient.SqlParameter("@SentFrom", sentFrom)
            args(2) = New SqlClient.SqlParameter("@Type", type)
            GetAlerts = ctx.ExecuteQuery(Of Alerts)(CommandType.StoredProcedure, "_CYTEREL_alerts_GetAlerts", args)
        End Using
    End Function
    ''' <summary>
    ''' gets all the alerts
    ''' </summary>
    Public Function GetAlertsAll() As IEnumerable(Of Alerts)
        ' This passes DNN's Null markers for all three filters. It returns every alert only if
        ' the procedure skips a filter that holds its Null marker.
        GetAlertsAll = GetAlerts(Null.NullInteger, Null.NullInteger, Null.NullString)
    End Function
    ''' <summary>
    ''' get a specific alert by alert id
    ''' </summary>
    Public Function GetAlertsByAlertID(ByVal _alertId As Integer) As Alerts
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of Alerts)
            ' The Return inside Using still disposes the context before the caller receives
            ' the alert.
            Return rep.GetById(_alertId)
        End Using
    End Function
    ''' <summary>
    '''  gets the alerts of a portal
    ''' </summary>
    Public Function GetAlertsByPortal(ByVal _portalId As Integer) As IEnumerable(Of Alerts)
        Using ctx As IDataContext = DataContext.Instance()
            ' Only the WHERE clause is given. The table and columns come from the Alerts
            ' mapping.
            GetAlertsByPortal = ctx.ExecuteQuery(Of Alerts)(System.Data.CommandType.Text, "WHERE PortalID = @0", _portalId)
        End Using
    End Function
    ''' <summary>
    ''' gets alerts sent by a specific user id
    ''' </summary>
    Public Function GetAlertsBySentBy(ByVal sentBy As Integer) As IEnumerable(Of Alerts)
        Using ctx As IDataContext = DataContext.Instance()
            GetAlertsBySentBy = ctx.ExecuteQuery(Of Alerts)(System.Data.CommandType.Text, "WHERE sentBy = @0", sentBy)
        End Using
    End Function
    ''' <summary>
    ''' create an alert
    ''' </summary>
    Public Sub CreateAlerts(t As Alerts)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of Alerts)
            rep.Insert(t)
        End Using
    End Sub
    ''' <summary>
    ''' updates alert settings
    ''' </summary>
    Public Sub UpdateAlerts(t As Alerts)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of Alerts)
            rep.Update(t)
        End Using
    End Sub
    ''' <summary>
    ''' deletes an alert
    ''' </summary>
    Public Sub DeleteAlerts(t As Alerts)
        Using ctx As IDataContext = DataContext.Instance()
            Dim rep = ctx.GetRepository(Of Alerts)
            rep.Delete(t)
        End Using
    End Sub
    ''' <summary>
    ''' deletes an alert by alert id
    ''' </summary>
    Public Sub DeleteAlertsByAlertID(ByVal _alertID As Integer)
        Dim objAlert As Alerts
        ' The explicit Dispose in Finally releases the context even when the lookup or the
        ' delete throws.
        Dim ctx As IDataContext = DataContext.Instance()
        Try
            Dim rep = ctx.GetRepository(Of Alerts)
            objAlert = rep.GetById(_alertID)
            rep.Delete(objAlert)
        Finally
            If Not ctx Is Nothing Then
                ctx.Dispose()
            End If
        End Try
    End Sub
End Class
