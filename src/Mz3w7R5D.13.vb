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

    Private supplyInsights As New List(Of String)
    Private vhA As New List(Of String)
    Private pgA As New List(Of String)
    Private UserSuppliers As New List(Of Supplier)
    ' Days the supply forecast report covers.
    Private forecastHorizon As Integer = 7

    Private Sub Cy3k6T2W(ByVal participantID As String, ByVal status As Boolean)
        TogglePaymentStatus(participantID, status)
    End Sub

    Private Sub Dm93BpRk(ByVal participantID As String, ByVal rating As Integer, ByVal comments As String)
        RecordParticipantFeedback(participantID, rating, comments)
    End Sub

    Private Sub s4JGj9n0(ByVal participantID As String, ByVal newRating As Integer)
        ModifyFeedbackRating(participantID, newRating)
    End Sub

    Private Sub j1E4QkAn(ByVal participantID As String)
        Dim participant = participantList.FirstOrDefault(Function(p) p.ID = participantID)
        If participant.ID IsNot Nothing Then SendWorkshopConfirmation(participant.Name)
    End Sub

    Private Sub Ke57SzMd(ByVal participantID As String)
        ' Participants are ranked by their average feedback rating, highest first. One without
        ' feedback has no rank, so nothing is logged for them.
        Dim ranking As List(Of String) = feedbackRecords.GroupBy(Function(f) f.ParticipantID) _
            .OrderByDescending(Function(g) g.Average(Function(f) f.Rating)) _
            .Select(Function(g) g.Key).ToList()
        Dim rank As Integer = ranking.IndexOf(participantID) + 1
        If rank > 0 Then
            LogActivity("Participant Rank", String.Format("Participant {0} ranks {1} of {2} by average rating", participantID, rank, ranking.Count))
        End If
    End Sub
End Class
