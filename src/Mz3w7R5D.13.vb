Partial Public Class Mz3w7R5D
    Public Sub New()
        SetupWorkshopSession()
        InitializeUserInterface()
        AttachEventHandlers()
        LoadInitialInventory()
        ConfigureWorkshopTemplates()
    End Sub

    <STAThread>
    Public Shared Sub Main()
        Application.Run(New Mz3w7R5D().mainForm)
    End Sub

    Private Sub s8RSx62N(ByVal activity As String, ByVal details As String)
        LogActivity(activity, details)
    End Sub

    Private Sub LogAction(ByVal activity As String, Optional ByVal details As String = "")
        LogActivity(activity, details)
    End Sub

    Private Sub Es75TwJc(ByVal message As String)
        DisplayNotification(message)
    End Sub

    Private Sub So4r7T5R()
        UpdateInventoryDisplay()
    End Sub

    Private Function b3HZj5o() As Double
        Return CalculateEngagementIndex()
    End Function

    Private Function o9KRk3g7() As List(Of String)
        Return GetAvailableThemes()
    End Function

    Private Function PredictUsageTrend(ByVal material As String) As Object
        ' Each participant uses the material once per template that lists it, at every workshop
        ' scheduled in the next 30 days; the total is spread over those 30 days.
        Dim perWorkshop = workshopTemplates.Values.Where(Function(t) t.Materials.Contains(material)).Count * participantList.Count
        Dim upcoming = workshopSchedule.Keys.Where(Function(d) d >= Date.Today AndAlso d < Date.Today.AddDays(30)).Count
        Return New With {.Material = material, .Trend = perWorkshop * upcoming / 30.0}
    End Function

    Private Function PredictInteractionSurge(ByVal day As Integer) As Object
        ' The daily log activity of the past week, grown by the engagement index for each day
        ' ahead.
        Dim dailyInteractions = sessionLogs.Where(Function(l) l.SessionDate > Date.Now.AddDays(-7)).Count / 7.0
        Return New With {.Day = Date.Today.AddDays(day), .Surge = dailyInteractions * (1 + b3HZj5o() * day)}
    End Function

    Private Function CalculateDynamicPrice(ByVal tier As String) As Decimal
        ' The tier's current price rises with the share of places taken, by 15% when full.
        Return pricingTiers(tier) * CDec(1 + participantList.Count / maxParticipants * 0.15)
    End Function

    Private Function GetMaterialSustainabilityIndex() As Double
        ' The share of materials stocked above the threshold.
        Return inventory.Values.Where(Function(v) v > inventoryThreshold).Count / inventory.Count
    End Function

    Private Function ProjectEcoScore(ByVal item As KeyValuePair(Of String, Integer)) As Object
        Return New With {.Material = item.Key, .EcoScore = ApplyGrowthFactor(item.Value * 0.08)}
    End Function
End Class
