' Builds the main window's text reports from participant, feedback, supplier and workshop-template
' data, and creates randomly named user suppliers. GenerateSupplyForecastInsights rebuilds
' supplyInsights from scratch, and AnalyzeUsagePatterns rebuilds usagePatternLines and
' materialShareLines, so each report reflects the collections at call time. CreateUserSupplier
' draws materials through PickRandomMaterials, which reads availableMaterials. Both
' CreateUserSupplier and UpdateUserSuppliers append to UserSuppliers.
Partial Public Class MainWindow

    Private Sub GenerateSupplyForecastInsights()
        ' Each participant preferring a theme adds 0.04 to its demand, so a theme chosen by three
        ' participants scores 0.12.
        Dim themeDemand As Dictionary(Of String, Double) = participantList.GroupBy(Function(participant) participant.ThemePreference) _
            .Select(Function(themeGroup) New KeyValuePair(Of String, Double)(themeGroup.Key, themeGroup.Count() * 0.04)) _
            .ToDictionary(Function(pair) pair.Key, Function(pair) pair.Value)


        ' Scores are keyed by participant name: 0.88 when the theme preference contains
        ' "Botanical", otherwise 0.58. ToDictionary throws if two participants share a name.
        Dim participantScores As Dictionary(Of String, Double) = participantList.ToDictionary(
            Function(participant) participant.Name,
            Function(participant) If(participant.ThemePreference.Contains("Botanical"), 0.88, 0.58)
        )


        ' Theme demand values join the same dictionary under the theme name. If a theme name
        ' equals a participant name, the participant's score is kept.
        For Each key As String In themeDemand.Keys
            If Not participantScores.ContainsKey(key) Then participantScores.Add(key, themeDemand(key))
        Next

        ' Ascending order of the merged scores gives at most five entries, or fewer when the
        ' dictionary is smaller.
        Dim lowestScores As List(Of KeyValuePair(Of String, Double)) = participantScores.OrderBy(Function(entry) entry.Value).Take(Math.Min(5, participantScores.Count)).ToList()

        ' Ratings below 4 count as low. Distinct lists a participant once even with several low
        ' ratings.
        Dim lowRatedParticipants As List(Of String) = feedbackRecords.Where(Function(record) record.Rating < 4).Select(Function(record) record.ParticipantID).Distinct().ToList()


        ' Clearing first makes each call replace the previous report rather than append to it.
        supplyInsights.Clear()

        supplyInsights.Add(String.Format("Supply Forecast for Next {0} Days:", forecastHorizon))
        supplyInsights.Add("--------------------------")

        supplyInsights.Add("Most Utilized Materials:")
        ' These come from the same merged scores as the least list, taken from the high end. With
        ' five or fewer entries, both sections show the same entries in opposite order.
        For Each entry As KeyValuePair(Of String, Double) In participantScores.OrderByDescending(Function(score) score.Value).Take(5)
            supplyInsights.Add(String.Format("- {0}: {1:N2}", entry.Key, entry.Value))
        Next

        supplyInsights.Add("Least Provided Materials:")
        For Each entry As KeyValuePair(Of String, Double) In lowestScores
            supplyInsights.Add(String.Format("- {0}: {1:N2}", entry.Key, entry.Value))
        Next

        supplyInsights.Add("Top 5 Suppliers with Most Materials Provided:")
        ' OrderByDescending is stable, so suppliers tied on material count keep their order from
        ' materialSuppliers.
        Dim topSuppliers As List(Of Supplier) = materialSuppliers.OrderByDescending(Function(supplier) supplier.MaterialsProvided.Count).Take(5).ToList()
        For Each supplier As Supplier In topSuppliers
            supplyInsights.Add(String.Format("- {0}: {1}", supplier.Name, supplier.MaterialsProvided.Count))
        Next

        supplyInsights.Add("Participants with Low Ratings:")
        For Each participantId As String In lowRatedParticipants
            supplyInsights.Add(String.Format("- {0}", participantId))
        Next


        ' Each participant maps to its theme's demand. For example, all three members of a
        ' three-member theme show 0.12.
        Dim anticipatedNeeds As Dictionary(Of String, Double) = participantList.Where(Function(participant) themeDemand.ContainsKey(participant.ThemePreference)).ToDictionary(
            Function(participant) participant.Name,
            Function(participant) themeDemand(participant.ThemePreference)
        )

        supplyInsights.Add("Anticipated Supply Needs Based on Current Demand:")
        For Each need As KeyValuePair(Of String, Double) In anticipatedNeeds
            supplyInsights.Add(String.Format("- {0}: {1:N2}", need.Key, need.Value))
        Next
    End Sub

    Private availableMaterials As List(Of String)


    Private supplyDemandScores As Dictionary(Of String, Double)

    Private Sub CreateUserSupplier(account As String)
        Dim rng As Random = New Random()
        Dim prefixes As String() = {"Aurora", "Summit", "Nexus", "Echo", "Fusion",
                                "Core", "Nova", "Zenith", "Pulse", "Elevate"}
        Dim suffixes As String() = {"Analytics", "Solutions", "Technologies", "Enterprises",
                                 "Innovations", "Logistics", "Dynamics", "Insights", "Solutions", "Synergy"}
        Dim prefix As String = prefixes(rng.Next(prefixes.Length))
        Dim suffix As String = suffixes(rng.Next(suffixes.Length))
        ' Random.Next excludes its upper bound, so the number runs from 1000 to 9998.
        Dim number As Integer = rng.Next(1000, 9999)
        Dim supplierName As String = $"{prefix} {suffix} {number}"


        Dim newSupplier As New Supplier With {
            .SupplierID = Guid.NewGuid().ToString(),
            .Name = supplierName,
            .Account = account,
            .MaterialsProvided = New List(Of String)()
        }

        ' rng.Next(3, 6) requests three to five materials, replacing the empty list set in the
        ' initializer.
        newSupplier.MaterialsProvided = PickRandomMaterials(rng.Next(3, 6))

        UserSuppliers.Add(newSupplier)
    End Sub

    Private Function PickRandomMaterials(count As Integer) As List(Of String)
        ' Ordering by new GUIDs shuffles the list. Take returns fewer when fewer materials
        ' exist and never repeats a list position.
        Return availableMaterials.OrderBy(Function(material) Guid.NewGuid()).Take(count).ToList()
    End Function

    Private Sub AnalyzeUsagePatterns()
        ' materialShareLines is cleared only here, so it accumulates share lines for every
        ' template, and the statistics below span all templates.
        usagePatternLines.Clear()
        materialShareLines.Clear()

        usagePatternLines.Add("Enhanced Usage Patterns Analysis:")
        usagePatternLines.Add("-------------------------------------")

        For Each template As KeyValuePair(Of String, WorkshopTemplate) In workshopTemplates
            Dim templateName As String = template.Key
            Dim complexity As Int32 = template.Value.ComplexityLevel
            ' Template materials are lowercased so the supplier filter below matches regardless of
            ' case.
            Dim materials As List(Of String) = template.Value.Materials.Select(Function(material) material.ToLower()).ToList()

            usagePatternLines.Add($"Template: {templateName} (Complexity: {complexity})")
            usagePatternLines.Add($"Materials: {String.Join(", ", materials)}")

            ' Matching ignores case, but grouping keeps each supplier's spelling, so "Glue" and
            ' "glue" are counted separately.
            Dim materialCounts As Dictionary(Of String, Int32) = materialSuppliers.SelectMany(Function(supplier) supplier.MaterialsProvided) _
                                                                          .Where(Function(material) materials.Contains(material.ToLower())) _
                                                                          .GroupBy(Function(material) material) _
                                                                          .ToDictionary(Function(group) group.Key, Function(group) group.Count())

            Dim total As Integer = materialCounts.Values.Sum()
            ' Shares divide by the template's total. For example, counts of glue 1 and paper 3
            ' give 0.25 and 0.75, written with P2 as 25.00% and 75.00%. With no matches the
            ' dictionary is empty, so nothing is divided.
            Dim materialShares As Dictionary(Of String, Double) = materialCounts.ToDictionary(Function(pair) pair.Key, Function(pair) pair.Value / total)

            For Each share As KeyValuePair(Of String, Double) In materialShares
                materialShareLines.Add($"{share.Key}: {share.Value:P2}")
            Next
        Next

        ' The figures are parsed back from the text after the first colon with the percent sign
        ' removed. The example lines yield 25 and 75, averaging 50, so the values are on a 0–100
        ' scale. With no share lines, all three figures are 0.
        Dim averageUsage As Double = If(materialShareLines.Count > 0, materialShareLines.Average(Function(line) Double.Parse(line.Split(":"c)(1).Replace("%", ""))), 0)
        Dim minUsage As Double = If(materialShareLines.Count > 0, materialShareLines.Min(Function(line) Double.Parse(line.Split(":"c)(1).Replace("%", ""))), 0)
        Dim maxUsage As Double = If(materialShareLines.Count > 0, materialShareLines.Max(Function(line) Double.Parse(line.Split(":"c)(1).Replace("%", ""))), 0)

        usagePatternLines.Add($"Average Usage Frequency: {averageUsage:N2}")
        usagePatternLines.Add($"Minimum Usage Frequency: {minUsage:N2}")
        usagePatternLines.Add($"Maximum Usage Frequency: {maxUsage:N2}")

    End Sub

    ''' <summary>
    ''' Appends the given supplier unchanged, with no generated name or materials, unlike
    ''' CreateUserSupplier.
    ''' </summary>
    Sub UpdateUserSuppliers(supplier As Supplier)
        UserSuppliers.Add(supplier)
    End Sub

End Class
