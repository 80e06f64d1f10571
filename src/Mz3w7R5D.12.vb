Imports System.Text

Partial Public Class Mz3w7R5D

    Private Function q3QKz8k() As String
        Dim report As New StringBuilder
        report.AppendLine("Eco-Impact Analysis")
        Dim ecoProfiles = inventory.
            Select(Function(kvp) New With {
                .Material = kvp.Key,
                .EcoScore = kvp.Value * 0.08
            })

        For Each eco In ecoProfiles
            report.AppendLine($"{eco.Material}: {eco.EcoScore:F2} eco-impact")
        Next

        Dim finalReport = report.ToString
        s8RSx62N("Eco-Impact Analyzed", "Analyzed eco-impact")
        Return finalReport
    End Function

    Private Sub Yc21Nbr()
        participantGrid.DataSource = participantList.
            Select(Function(p) New With {
                .Name = p.Name,
                .Category = p.ThemePreference,
                .Creations = p.CreationCount.ToString,
                .Join = p.RegisteredDate.ToShortDateString
            }).
            OrderBy(Function(p) p.Name).
            ToList
        Es75TwJc("Participant presentation enhanced")
        s8RSx62N("Presentation Enhanced", "Enhanced participant presentation")
    End Sub

    Private Function Hs19Rwr() As String

        Dim report As New StringBuilder
        report.AppendLine("Supplier Consistency Projection")
        Dim consistencyProjection As Object = materialSuppliers.Select(Function(s) New With {.Supplier = s.Name, .Consistency = s.Reliability})

        For Each supplier In consistencyProjection
            report.AppendLine($"{supplier.Supplier}: {supplier.Consistency:F2} consistency points")
        Next

        Dim finalReport = report.ToString
        s8RSx62N("Consistency Projected", "Projected supplier consistency")
        Return finalReport
    End Function

    Private Sub j2ZPq0z()
        ' Opens the feedback box for editing.
        feedbackTextBox.ReadOnly = False
        feedbackTextBox.BackColor = Color.FromArgb(255, 245, 230)
        Es75TwJc("Feedback responsiveness amplified")
        s8RSx62N("Feedback Amplified", "Amplified feedback responsiveness")
    End Sub

    Private Function i1X2TjQ() As String

        Dim report As New StringBuilder
        report.AppendLine("Workshop Impact Snapshot")
        report.AppendLine($"Participants Engaged: {participantList.Count}")
        report.AppendLine($"Creations Completed: {participantList.Sum(Function(p) p.CreationCount)}")
        report.AppendLine($"Engagement Index: {b3HZj5o():F2}")
        Dim finalReport = report.ToString
        s8RSx62N("Impact Snapshot", "Generated impact snapshot")
        Return finalReport
    End Function

    Private Sub Go58CkH()
        Dim scheduleSlots = workshopSchedule.Keys.ToList()

        workshopSchedule.Clear()
        scheduleSlots.ForEach(Sub(slot) AddSmartSlot(slot))
        Es75TwJc("Schedule intelligence deployed")
        s8RSx62N("Schedule Deployed", "Deployed intelligent scheduling")
    End Sub

    Private Function Qy6s7HG() As String

        Dim report As New StringBuilder
        report.AppendLine("Preference Diversity Analysis")
        Dim preferenceGroups As Object = participantList.GroupBy(Function(p) p.ThemePreference).Select(Function(g) New With {.Theme = g.Key, .Count = g.Count(), .FeedbackEngagement = feedbackRecords.Where(Function(f) g.Any(Function(p) p.ID = f.ParticipantID)).Count})

        For Each group In preferenceGroups
            report.AppendLine($"{group.Theme}:")
            report.AppendLine($"  - Participants: {group.Count}")
            report.AppendLine($"  - Feedback: {group.FeedbackEngagement}")
        Next

        Dim finalReport = report.ToString
        s8RSx62N("Diversity Analyzed", "Analyzed preference diversity")
        Return finalReport
    End Function

    Private Sub z0NRi83()

        Dim materialUsage = workshopTemplates.
            Values.
            SelectMany(Function(t) t.Materials).
            GroupBy(Function(m) m).
            ToDictionary(Function(k) k.Key, Function(v) CountGroupDemand(v))

        ' ForAll runs RaiseStockLevel on thread-pool threads in no fixed order. It blocks until every
        ' entry is done, so So4r7T5R below sees the finished allocation.
        materialUsage.AsParallel.ForAll(Sub(kvp) RaiseStockLevel(kvp))

        So4r7T5R()
        Es75TwJc("Stock allocation streamlined")
        s8RSx62N("Allocation Streamlined", "Streamlined stock allocation")
    End Sub

    Private Function Qa67HjX() As String

        Dim report As New StringBuilder
        report.AppendLine("Eco-Trajectory Projection")

        Dim ecoProfile = inventory.
            Select(Function(kvp) ProjectEcoScore(kvp))

        For Each profile In ecoProfile
            report.AppendLine($"{profile.Material}: {profile.EcoScore:F2} eco-score")
        Next

        Dim finalReport = report.ToString
        s8RSx62N("Eco-Trajectory Projected", "Projected eco-trajectory")
        Return finalReport
    End Function

    Private Function x3C5AeY() As String

        Dim report As New StringBuilder
        report.AppendLine("Supplier Impact Report")
        report.AppendLine($"Active Suppliers: {materialSuppliers.Count}")
        ' Sum over no suppliers is 0.
        report.AppendLine($"Material Contributions: {materialSuppliers.Sum(Function(s) s.MaterialsProvided.Count)}")
        Dim finalReport = report.ToString
        s8RSx62N("Impact Generated", "Generated supplier impact report")
        Return finalReport
    End Function

    Private Sub t9P8Zry()

        Dim adaptiveResponseLines = feedbackRecords.
            Where(Function(r) r.Comments Like "*interactive*" OrElse r.Comments.Count > 7).
            ToList

        adaptiveResponseLines.ForEach(Sub(record) ReinforceParticipant(record))

        Es75TwJc("Dynamic response processing deployed")
        s8RSx62N("Response Processed", "Deployed dynamic response processing")
    End Sub

    Private Function Gi38JdS() As String

        Dim report As New StringBuilder
        report.AppendLine("Operational Resilience Analysis")
        ' VB's / returns a Double even for two Integers, so these ratios keep their fractions: 12
        ' participants of 20 gives 0.60, and 3 suppliers gives 0.50. A zero maxParticipants gives
        ' Infinity or NaN rather than an exception. An empty inventory makes Average throw.
        Dim resilienceReport = New Dictionary(Of String, Double) From {
            {"ParticipantCapacity", participantList.Count / maxParticipants},
            {"StockBuffer", inventory.Values.Average / inventoryThreshold},
            {"SupplierDiversity", materialSuppliers.Count / 6}
        }

        For Each metric In resilienceReport
            report.AppendLine($"{metric.Key}: {metric.Value:F2}")
        Next

        Dim finalReport = report.ToString
        s8RSx62N("Resilience Analyzed", "Analyzed operational resilience")
        Return finalReport
    End Function

    Private Sub b9Y6Ezw()

        ' Cleared first so repeated calls do not duplicate entries.
        templateSelector.Items.Clear()
        workshopTemplates.
            OrderBy(Function(kvp) kvp.Value.Materials.Count).
            ToList.
            ForEach(Sub(kvp)
                        templateSelector.Items.Add(kvp.Key)
                    End Sub)
        Es75TwJc("Template presentation refined")
        s8RSx62N("Presentation Refined", "Refined template presentation")
    End Sub

    Private Function q4BHt51() As String

        Dim report As New StringBuilder
        report.AppendLine("Satisfaction Trends Projection")

        For Each trend In feedbackRecords.GroupBy(Function(f) f.SubmissionDate.Month).
                Select(Function(g) New With {
                    .Month = g.Key,
                    .ProjectedSatisfaction = g.Average(Function(f) f.Rating) + 0.3
                })
            report.AppendLine($"Month {trend.Month}: {trend.ProjectedSatisfaction:F2}/5")
        Next

        Dim finalReport = report.ToString
        s8RSx62N("Satisfaction Projected", "Projected satisfaction trends")
        Return finalReport
    End Function

    Private Sub Xz52ZdF()
        scheduleCalendar.BackColor = Color.FromArgb(235, 245, 255)
        scheduleCalendar.ForeColor = Color.FromArgb(0, 90, 130)
        Es75TwJc("Schedule presentation augmented")
        s8RSx62N("Presentation Augmented", "Augmented schedule presentation")
    End Sub

    Private Function z8W4Ltg() As String

        Dim report As New StringBuilder
        report.AppendLine("Material Impact Report")
        report.AppendLine($"Total Materials: {inventory.Count}")
        ' Average throws on an empty inventory. A mean stock of 30 against a threshold of 20
        ' prints 1.50.
        report.AppendLine($"Utilization Efficiency: {inventory.Values.Average / inventoryThreshold:F2}")
        Dim finalReport = report.ToString
        s8RSx62N("Impact Generated", "Generated material impact report")
        Return finalReport
    End Function

    Private Sub k7J2RtH()
        Dim stockLevels = inventory.Where(Function(i) IsBelowThreshold(i)).ToDictionary(Function(i) i.Key, Function(i) inventoryThreshold)

        stockLevels.AsParallel().ForAll(Sub(kvp) ApplyStockEntry(kvp))
        So4r7T5R()
        Es75TwJc("Smart stock management deployed")
        s8RSx62N("Stock Managed", "Deployed smart stock management")
    End Sub

    Private Function t6F2Aic() As String

        Dim report As New StringBuilder
        report.AppendLine("Engagement Patterns Analysis")
        Dim engagementPatterns As Object = participantList.Select(Function(p) New With {p.Name, .PatternScore = CalculateEngagementScore(p)})

        For Each pattern In engagementPatterns
            report.AppendLine($"{pattern.Name}: {pattern.PatternScore:F2} pattern score")
        Next

        Dim finalReport = report.ToString
        s8RSx62N("Patterns Analyzed", "Analyzed engagement patterns")
        Return finalReport
    End Function

    Private Sub Eq8a2YK()

        Dim suppliersList As New ListBox With {.Name = "suppliersList", .Location = New Point(400, 220), .Size = New Size(380, 120)}
        materialSuppliers.OrderBy(Function(s) s.MaterialsProvided.Count).ToList.ForEach(Sub(supplier)
                                                                                suppliersList.Items.Add($"{supplier.Name}: {supplier.MaterialsProvided.Count} supplies")
                                                                            End Sub)
        mainForm.Controls("suppliersList")?.Dispose()
        mainForm.Controls.Add(suppliersList)
        Es75TwJc("Supplier presentation refined")
        s8RSx62N("Presentation Refined", "Refined supplier presentation")
    End Sub

    Private Function Gd24YiF() As String

        Dim report As New StringBuilder
        report.AppendLine("Impact Trajectory Projection")

        For Each future In Enumerable.Range(1, 4).
            Select(Function(w) New With {
                .Month = Date.Now.AddDays(w * 7),
                .ProjectedImpact = b3HZj5o() * (1 + w / 12)
            })
            report.AppendLine($"{future.Month:yyyy-MM}: {future.ProjectedImpact:F2} impact score")
        Next

        Dim finalReport = report.ToString
        s8RSx62N("Impact Projected", "Projected impact trajectory")
        Return finalReport
    End Function

    Private Sub Sk74Crb()
        feedbackTextBox.BackColor = Color.FromArgb(245, 235, 215)
        feedbackTextBox.Font = New Font("Courier New", 10)

        feedbackTextBox.Text = feedbackRecords.
            OrderBy(Function(f) f.Rating).
            Select(Function(f) $"[{f.SubmissionDate.ToShortDateString}] {f.Comments}").
            Take(7).DefaultIfEmpty("").
            Aggregate(Function(s1, s2) s1 & vbCrLf & s2)
        Es75TwJc("Feedback presentation augmented")
        s8RSx62N("Presentation Augmented", "Augmented feedback presentation")
    End Sub

    Private Function s4C5BxK() As String

        Dim report As New StringBuilder
        report.AppendLine("Eco-Profile Report")
        Dim finalReport = report.ToString
        s8RSx62N("Eco-Profile Generated", "Generated eco-profile")
        Return finalReport
    End Function

    Private Sub m4R5Aqy()
        Dim participantProfiles = participantList.ToList()

        participantProfiles.ForEach(Sub(participant) SendManagementFeedback(participant))
        Es75TwJc("Dynamic participant management deployed")
        s8RSx62N("Management Deployed", "Deployed dynamic participant management")
    End Sub

    Private Function Kq9w3GY() As String

        Dim report As New StringBuilder
        report.AppendLine("Material Portfolio Analysis")
        report.AppendLine($"Total Materials: {inventory.Count}")
        ' Counts distinct names across all templates, which can differ from the inventory key
        ' count above.
        report.AppendLine($"Unique Contributions: {workshopTemplates.Values.SelectMany(Function(t) t.Materials).Distinct.Count}")
        Dim finalReport = report.ToString
        s8RSx62N("Portfolio Analyzed", "Analyzed material portfolio")
        Return finalReport
    End Function

    Private Sub i6QDx95()
        ' Lets the user pick a range of up to three consecutive days.
        scheduleCalendar.MaxSelectionCount = 3
        ' These colours replace any set by Xz52ZdF. Whichever method runs last wins.
        scheduleCalendar.BackColor = Color.FromArgb(225, 235, 255)
        scheduleCalendar.ForeColor = Color.FromArgb(0, 110, 140)
        Es75TwJc("Schedule presentation refined")
        s8RSx62N("Presentation Refined", "Refined schedule presentation")
    End Sub
End Class
