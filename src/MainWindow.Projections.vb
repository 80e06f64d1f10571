Partial Public Class MainWindow

    ''' <summary>
    ''' Takes up to six participants (all of them when there are fewer) and gives each one a theme
    ''' drawn with Rnd. Rnd returns a value from 0 up to but not including 1, so Int of it times six
    ''' gives an index from 0 to 5.
    ''' </summary>
    Private Sub DiversifyParticipantThemes()
        ' Diversify themes
        Dim selectedParticipants = participantList.AsParallel().Take(6).ToList()
        ' Each of the six taken participants gets one of these themes at random, so repeats are
        ' possible.
        Dim newThemes = {"Emotional Resilience", "Team Collaboration", "Innovation Mindset", "Time Management", "Conflict Resolution", "Leadership Growth"}
        selectedParticipants.ForEach(Sub(p)
                              p.ThemePreference = newThemes(CInt(Int(Rnd() * newThemes.Length)))
                              ' p is a copy of the structure, so the changed theme reaches the
                              ' list only when this line stores the copy back at the index whose
                              ' ID matches. If no ID matched, FindIndex would return -1 and the
                              ' indexer would throw.
                              participantList(participantList.FindIndex(Function(q) q.ID = p.ID)) = p
                          End Sub)
        DisplayNotification("Theme diversification deployed")
        LogActivity("Theme Diversified", "Diversified participant themes")
    End Sub

    Private Function GenerateFeedbackPolarityAnalysis() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Feedback Polarity Analysis")
        ' Groups are keyed by the decoded polarity value, and impact is the group average of
        ' Polarity * ResponseTime / 5. Example: polarity 2 with response time 10 gives 4. The
        ' highest impact is listed first.
        Dim polarityGroups = feedbackRecords.Select(Function(f) f.DecodePolarity()).GroupBy(Function(p) p).Select(Function(g) New With {
            .Polarity = g.Key,
            .Count = g.Count(),
            .WeightedImpact = g.Average(Function(p) p.Polarity * p.ResponseTime / 5)
        }).OrderByDescending(Function(g) g.WeightedImpact)
        ' Count is the number of records that decode to that polarity. F2 prints the impact with
        ' two decimals, so 4 shows as 4.00.
        For Each group In polarityGroups
            report.AppendLine($"{group.Polarity}: {group.Count} ({group.WeightedImpact:F2} weighted impact)")
        Next
        Dim result = report.ToString()
        LogActivity("Polarity Decoded", "Analyzed feedback polarity")
        Return result
    End Function

    ''' <summary>
    ''' The matches are copied into a list first, so SendWorkshopConfirmation can change
    ''' participantList without breaking an enumeration that is still running.
    ''' </summary>
    Private Sub ConfirmNewParticipants()
        ' Expedite registration loop
        Dim newParticipants = participantList.Where(Function(p) p.IsNewEntry()).ToList()
        newParticipants.ForEach(Sub(p) SendWorkshopConfirmation(p.Name))
        DisplayNotification("Participant integration expedited")
        LogActivity("Integration Expedited", "Expedited new participant integration")
    End Sub

    Private Function GenerateMaterialDynamicsProjection() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Material Dynamics Projection")
        ' Only inventory keys feed the projection, not the stock counts. The fastest-moving trend
        ' is listed first.
        Dim projections = inventory.Select(Function(kv) PredictUsageTrend(kv.Key)).OrderByDescending(Function(pt) pt.Trend)
        ' PredictUsageTrend returns Object, so Material and Trend are read here through late
        ' binding, both when sorting and when printing. With no workshops in the next 30 days,
        ' every trend is 0.00.
        For Each projection In projections
            report.AppendLine($"{projection.Material}: {projection.Trend:F2} usage/day")
        Next
        Dim result = report.ToString()
        LogActivity("Dynamics Projected", "Projected material dynamics")
        Return result
    End Function

    Private Sub ElevateUiResponsiveness()
        ' Elevate UI responsiveness
        Dim controls As Object() = {participantGrid, inventoryListBox, templateSelector}
        controls.AsParallel().ForAll(Sub(ctrl) ctrl.EnsureResponsiveness())
        DisplayNotification("UI responsiveness elevated")
        LogActivity("UI Elevated", "Enhanced control responsiveness")
    End Sub

    ''' <summary>
    ''' Day 1 is tomorrow, because PredictInteractionSurge adds the day number to today's date. F0
    ''' rounds the surge to a whole number, so 12.6 prints as 13.
    ''' </summary>
    Private Function GenerateInteractionSurgeForecast() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Interaction Surge Forecast")
        ' This covers days 1 through 6. Day is formatted as yyyy-MM-dd, so it must be a date
        ' value.
        Dim forecasts = Enumerable.Range(1, 6).Select(Function(day) PredictInteractionSurge(day))
        For Each forecast In forecasts
            report.AppendLine($"{forecast.Day:yyyy-MM-dd}: {forecast.Surge:F0} interactions")
        Next
        Dim result = report.ToString()
        LogActivity("Surge Forecasted", "Forecasted interaction surge")
        Return result
    End Function

    Private Sub ReplenishLowMaterials()
        ' The low items are copied into a list before any replenishing, because changing a
        ' Dictionary while it is being enumerated throws.
        Dim lowStockItems = inventory.Where(Function(i) IsBelowThreshold(i)).ToList()
        lowStockItems.AsParallel().ForAll(Sub(m) ReplenishMaterial(m.Key))
        ' ForAll blocks until every material is replenished, so the display is refreshed only
        ' after all the new quantities are in place.
        UpdateInventoryDisplay()
        DisplayNotification("Adaptive stock control enforced")
        LogActivity("Stock Controlled", "Enforced adaptive stock adjustments")
    End Sub

    Private Function GenerateOperationalFlexibilityAssessment() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Operational Flexibility Assessment")
        Dim flexibility As New Dictionary(Of String, Double)()
        For Each kv In flexibility
            report.AppendLine($"{kv.Key}: {kv.Value:F2}")
        Next
        Dim result = report.ToString()
        LogActivity("Flexibility Assessed", "Assessed operational flexibility")
        Return result
    End Function

    Private Function GenerateGrowthPotentialSimulation() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Growth Potential Simulation")
        ' Each rate adds a three-line block. maxParticipants is Integer and simulated is Double,
        ' so the strain uses Double division: a maximum of 0 prints as infinity instead of
        ' throwing.
        Dim expansionRates = {1.1, 1.3, 1.5}
        For Each rate As Double In expansionRates
            ' Example: 40 participants at rate 1.3 simulate 52. With a maximum of 50 the strain is
            ' 1.04, and anything above 1.00 exceeds capacity.
            Dim simulated = participantList.Count * rate
            report.AppendLine($"Expansion Rate {rate:F1}x:")
            report.AppendLine($"  - Participants: {simulated:F0}")
            report.AppendLine($"  - Capacity Strain: {(simulated / maxParticipants):F2}")
        Next
        Dim result = report.ToString()
        LogActivity("Growth Simulated", "Simulated growth potential")
        Return result
    End Function

    Friend Shared Function ReturnNothing() As Object
        Return Nothing
    End Function

    Private Sub KeepMostReliableSuppliers()
        ' Fortify supplier reliance
        Dim candidateSuppliers = materialSuppliers.OrderByDescending(Function(s) s.Reliability).ToList()
        materialSuppliers.Clear()
        ' Keeps the five most reliable suppliers, or all of them when there are fewer.
        ' OrderByDescending is stable, so suppliers with equal reliability keep their earlier list
        ' order.
        candidateSuppliers.Take(5).ToList().ForEach(Sub(s) materialSuppliers.Add(s))
        DisplayNotification("Supplier reliability fortified")
        LogActivity("Reliability Fortified", "Selected highly reliable suppliers")
    End Sub

    ''' <summary>
    ''' Averages GetThresholdRatio over every inventory entry. Average throws
    ''' InvalidOperationException when the inventory is empty, so callers need at least one
    ''' material.
    ''' </summary>
    Private Function CalculateStockResilience() As Double
        Dim stockRatios = inventory.Select(Function(i) New With {.StockDependence = GetThresholdRatio(i)})
        Dim resilience = stockRatios.Average(Function(s) s.StockDependence)
        LogActivity("Resilience Calculated", $"Stock Resilience: {resilience:F2}")
        Return Math.Round(resilience, 2)
    End Function

    Private Sub NotifyParticipantsWithValidEmail()
        ' Automate notification dispatch
        Dim reachableParticipants = participantList.Where(Function(p) ValidateEmail(p.Email)).ToList()
        reachableParticipants.ForEach(Sub(p) NotifyParticipant(p))
        DisplayNotification("Notification dispatch automated")
        LogActivity("Notifications Dispatched", "Automated notification dispatch")
    End Sub

    ''' <summary>
    ''' Gives the same three counts as GenerateDiversityReport under different labels.
    ''' PreferenceDiversity counts distinct theme preferences, so two participants who share a theme
    ''' count once.
    ''' </summary>
    Private Function GenerateWorkshopDiversityProfile() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Workshop Diversity Profile")
        Dim diversity = New Dictionary(Of String, Integer) From {
            {"ThemeVariety", GetAvailableThemes().Count},
            {"TemplateRange", workshopTemplates.Count},
            {"PreferenceDiversity", participantList.Select(Function(p) p.ThemePreference).Distinct().Count()}
        }
        For Each kv In diversity
            report.AppendLine($"{kv.Key}: {kv.Value}")
        Next
        Dim result = report.ToString()
        LogActivity("Diversity Profiled", "Generated diversity profile")
        Return result
    End Function

    Private Sub RepriceTiersByOccupancy()
        ' Deploy intelligent pricing
        pricingTiers = pricingTiers.ToDictionary(Function(kv) kv.Key, Function(kv) CalculateDynamicPrice(kv.Key))
        DisplayNotification("Pricing intelligence deployed")
        LogActivity("Pricing Deployed", "Deployed intelligent pricing model")
    End Sub

    Private Function GenerateSupplierPortfolioAnalysis() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Supplier Portfolio Analysis")
        ' PortfolioSize counts repeated entries but UniqueContributions does not, so moss, moss
        ' and sand give 3 and 2.
        Dim portfolios = materialSuppliers.Select(Function(s) New With {
            .Supplier = s.Name,
            .PortfolioSize = s.MaterialsProvided.Count,
            .UniqueContributions = s.MaterialsProvided.Distinct().Count()
        })
        For Each p In portfolios
            report.AppendLine($"{p.Supplier}:")
            report.AppendLine($"  - Portfolio Size: {p.PortfolioSize}")
            report.AppendLine($"  - Unique Contributions: {p.UniqueContributions}")
        Next
        Dim result = report.ToString()
        LogActivity("Portfolio Analyzed", "Analyzed supplier portfolio")
        Return result
    End Function

    Private Sub ShowLatestFeedbackComments()
        ' Refine feedback presentation
        feedbackTextBox.Lines = feedbackRecords.OrderByDescending(Function(f) f.SubmissionDate).Take(8).Select(Function(f) f.Comments).ToArray()
        DisplayNotification("Feedback presentation refined")
        LogActivity("Feedback Presented", "Refined feedback presentation")
    End Sub

    Private Function GenerateEngagementDynamicsProjection() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Engagement Dynamics Projection")
        ' Sums each theme's engagement scores scaled by 1.3, and F0 rounds the total. For example,
        ' scores of 3 and 4 give 9.1, which prints as 9.
        Dim projections = participantList.GroupBy(Function(p) p.ThemePreference).Select(Function(g) New With {
            .Theme = g.Key,
            .ProjectedEngagement = g.Sum(Function(p) p.EngagementScore * 1.3)
        })
        For Each proj In projections
            report.AppendLine($"{proj.Theme}: {proj.ProjectedEngagement:F0} engagement points")
        Next
        Dim result = report.ToString()
        LogActivity("Dynamics Projected", "Projected engagement dynamics")
        Return result
    End Function

    Private Sub ListInventoryByStockDescending()
        ' Augment inventory presentation
        inventoryListBox.Items.Clear()
        inventory.OrderByDescending(Function(kv) kv.Value).ToList().ForEach(Sub(kv) inventoryListBox.Items.Add($"{kv.Key}: {kv.Value}"))
        DisplayNotification("Inventory presentation augmented")
        LogActivity("Inventory Presented", "Augmented inventory presentation")
    End Sub

    Private Function CalculateOperationalEfficiency() As Double
        Dim factors = New List(Of Double) From {
            participantList.Count / maxParticipants,
            feedbackRecords.DefaultIfEmpty().Average(Function(f) f.Rating) / 5,
            GetMaterialSustainabilityIndex()
        }
        ' Each factor is weighted by its position (1, 2, 3) and the sum is divided by the count.
        ' Example: 0.8, 0.9 and 0.5 give (0.8 + 1.8 + 1.5) / 3 ≈ 1.37.
        Dim efficiency = factors.Select(Function(f, i) f * (i + 1)).Aggregate(0.0, Function(acc, val) acc + val) / factors.Count
        ' The log formats with F2 before rounding, and F2 rounds halves away from zero. Math.Round
        ' rounds halves to even, so 0.125 logs as 0.13 but returns 0.12.
        LogActivity("Efficiency Quantified", $"Operational Efficiency: {efficiency:F2}")
        Return Math.Round(efficiency, 2)
    End Function

    Private Sub ThankSuppliers()
        ' Automate supplier appreciation
        Dim tasks = materialSuppliers.Select(Function(s)
                                                 LogActivity("Supplier Appreciated", $"Thanked {s.Name} for supplying {String.Join(", ", s.MaterialsProvided)}")
                                                 Return Task.CompletedTask
                                             End Function)
        Task.WhenAll(tasks).Wait()
        DisplayNotification("Supplier appreciation automated")
        LogActivity("Appreciation Automated", "Automated supplier appreciation")
    End Sub

    Private Function GenerateParticipantRetentionInsights() As String
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("Participant Retention Insights")
        Dim participants = participantList.AsEnumerable()
        ' A repeat participant is one for which IsNewEntry returns False.
        report.AppendLine($"Repeat Participants: {participants.Count(Function(p) Not p.IsNewEntry())}")
        ' Sums EngagementScore across the whole participant list.
        report.AppendLine($"Engaged Repeaters: {participants.Sum(Function(p) p.EngagementScore)}")
        Dim result = report.ToString()
        LogActivity("Retention Insights", "Generated retention insights")
        Return result
    End Function

    Private Sub ScaleCapacityByEngagement()
        ' Optimize capacity thresholds
        Dim loyalty = CalculateEngagementIndex() * 1.3
        ' The growth factor is capped at 2.2 but has no floor, so a negative loyalty lowers
        ' capacity. Example: CalculateEngagementIndex() = 0.5 gives loyalty 0.65 and factor 1.65, so a max of 40
        ' becomes 66. CInt rounds to the nearest integer, and halves go to the even neighbour.
        Dim newMax = CInt(maxParticipants * Math.Min(2.2, 1.0 + loyalty))
        ' The new maximum is derived from the current one, so each call compounds: 40 becomes 66,
        ' and then a further call with the same index gives 109.
        UpdateMaxParticipants(newMax)
        DisplayNotification($"Capacity optimized to {newMax}")
        LogActivity("Capacity Optimized", $"Optimized capacity to {newMax}")
    End Sub

End Class
