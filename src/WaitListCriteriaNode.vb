''' <summary>
''' Builds and evaluates a tree that splits wait-list participants by up to five criteria, with one
''' level for each active criterion in the order of the positions the setting gives. BuildTree and
''' SetNodeParticipationCount call each other. Each inner node's count is the sum of its children,
''' and each leaf asks Participation for a count using the type, value and compare code of every
''' node on its path to the root. CalculateNodeParticipationCount then walks the finished tree
''' against one set of criteria. It stops at certain siblings and sums loosened copies of others.
''' CategoriesInOrder is shared, and its order sets how categories compare in that walk.
''' </summary>
Public Class WaitListCriteriaNode

#Region "Properties"
    Public Property NodeType As WaitListCriteria.NodeType
    ''' <summary>
    ''' Holds the category ID, priority level ID, risk score, date of birth or DateTime.MaxValue,
    ''' depending on NodeType; High Risk nodes leave it Nothing.
    ''' </summary>
    Public Property NodeTypeValue As Object
    Public Property PriorityLevel As String
    Public Property ParticipationCount As Integer
    ''' <summary>
    ''' Sent in each leaf query; BuildTree uses 2 and 3 for the two sides of a split value, 4 for
    ''' High Risk, 5 for Not High Risk and 0 for category and priority, and relaxed copies use 1.
    ''' </summary>
    Public Property CompareType As Integer
    Public Property Children As New List(Of WaitListCriteriaNode)
    ''' <summary>
    ''' Followed up to the root by SetNodeParticipationCount; CreateCopy does not copy it, so copied
    ''' nodes have no parent.
    ''' </summary>
    Public Property Parent As WaitListCriteriaNode
#End Region

#Region "Shared Funcs"

    ''' <summary>
    ''' Runs once before the first shared member is used, so every build and walk in the process
    ''' shares one category list.
    ''' </summary>
    Shared Sub New()
        CategoriesInOrder = Lookup.WICCategory.GetInPriorityOrder()
    End Sub
    Private Shared Property CategoriesInOrder As List(Of Lookup.WICCategory)

    ''' <summary>
    ''' Returns 0 when the criteria or its setting is missing; otherwise builds the full tree, which
    ''' runs every leaf query, and then evaluates the same wrapped criteria against it.
    ''' </summary>
    Public Shared Function CalculateForecastedParticipationLoss(criteria As WaitListCriteria) As Integer
        If criteria Is Nothing Then Return 0
        Dim settings = WaitListCriteriaSetting.GetWaitListCriteriaSettingByID(criteria.WaitListCriteriaSettingID)
        If settings Is Nothing Then Return 0
        Dim savedCriteria As New WaitOrCallListCriteria(criteria)
        Return CalculateParticipationCount(CreateWaitListTree(savedCriteria, settings), savedCriteria, settings)
    End Function

    ''' <summary>
    ''' The bare root is not returned, yet the returned nodes still reference it as Parent, so it
    ''' stays at the end of every leaf's path.
    ''' </summary>
    Public Shared Function CreateWaitListTree(criteria As WaitOrCallListCriteria, setting As WaitListCriteriaSetting) As List(Of WaitListCriteriaNode)
        ' Counts active criteria only; BuildTree raises this bound by one each time it passes an
        ' inactive position, so leaves fall on the last active level.
        Dim MaxDepth As Integer = CalculateTreeDepth(setting)
        Dim RootNode As New WaitListCriteriaNode
        ' Example: category at position 1 and age at 3 active, priority level at 2 inactive, bound
        ' 2; category nodes form depth 1, depth 2 passes to 3 with bound 3, and the age nodes
        ' there are leaves because 3 >= 3.
        BuildTree(RootNode, 1, criteria, setting, MaxDepth)
        Return RootNode.Children
    End Function

    ''' <summary>
    ''' Recursively builds the tree, returns total Participation Count beneath it.
    ''' </summary>
    ''' <param name="parent">Current Root Node.</param>
    ''' <param name="depth">Current Depth Level.</param>
    ''' <param name="criteria">Wait list Criteria.</param>
    ''' <param name="setting">Wait list setting.</param>
    ''' <param name="maxDepth">Max Tree Depth.</param>
    Private Shared Function BuildTree(parent As WaitListCriteriaNode, depth As Integer, criteria As WaitOrCallListCriteria, setting As WaitListCriteriaSetting, maxDepth As Integer) As Integer
        Dim NodeCount As Integer = 0 'Total children participation count
        ' Each Case compares depth with a criterion's configured position; with equal positions
        ' only the first listed Case runs, and a depth that matches no position adds no children
        ' and returns 0.
        Select Case depth
            Case setting.WICCategoryPriority
                If setting.WICCategoryActive Then
                    For Each category In CategoriesInOrder
                        ' Under a priority node only the pairs AllowCategoryAndPriorityCombination
                        ' accepts get a category node; at the top, or under any other node type,
                        ' every category gets one.
                        If parent.NodeType <> WaitListCriteria.NodeType.Priority OrElse AllowCategoryAndPriorityCombination(category.ID, parent.NodeTypeValue) Then
                            Dim WICNode = New WaitListCriteriaNode() With {.PriorityLevel = category.Name, .NodeType = WaitListCriteria.NodeType.WICCategory, .NodeTypeValue = category.ID, .Parent = parent, .CompareType = 0}
                            parent.Children.Add(WICNode)
                            ' Getting the child's count first builds its whole subtree, so the
                            ' value is the sum of that subtree's leaf queries.
                            WICNode.ParticipationCount = SetNodeParticipationCount(WICNode, depth, criteria, setting, maxDepth)
                            NodeCount += WICNode.ParticipationCount
                        End If
                    Next
                Else
                    ' An inactive criterion adds no level, and the same parent is handed to the
                    ' next position, with the leaf position moved one on to match.
                    NodeCount = BuildTree(parent, depth + 1, criteria, setting, maxDepth + 1)
                End If
            Case setting.PriorityLevelPriority
                If setting.PriorityLevelActive Then
                    ' Levels are added from highest DisplayOrder down, and the later walk visits
                    ' siblings in this order.
                    For Each priorityLevel As Lookup.PriorityLevel In Configuration.Current.PriorityLevels.OrderByDescending(Function(f) f.DisplayOrder)
                        ' Same pairing rule seen from the other side; parent.NodeTypeValue is an
                        ' Object converted to the Integer parameter.
                        If parent.NodeType <> WaitListCriteria.NodeType.WICCategory OrElse AllowCategoryAndPriorityCombination(parent.NodeTypeValue, priorityLevel.ID) Then
                            Dim PriorityLevelNode = New WaitListCriteriaNode() With {.PriorityLevel = "Priority " & priorityLevel.Name, .NodeType = WaitListCriteria.NodeType.Priority, .NodeTypeValue = priorityLevel.ID, .CompareType = 0, .Parent = parent}
                            parent.Children.Add(PriorityLevelNode)
                            PriorityLevelNode.ParticipationCount = SetNodeParticipationCount(PriorityLevelNode, depth, criteria, setting, maxDepth)
                            NodeCount += PriorityLevelNode.ParticipationCount
                        End If
                    Next
                Else
                    NodeCount = BuildTree(parent, depth + 1, criteria, setting, maxDepth + 1)
                End If
            Case setting.RiskScorePriority
                If setting.RiskScoreActive Then
                    ' A set score splits on that value, e.g. score 5 gives Risk Score < 5 with
                    ' compare 2 and Risk Score >= 5 with compare 3; without a score, one catch-all
                    ' node with value 0 and compare 3 is made.
                    If criteria.RiskScore IsNot Nothing Then
                        Dim sequence = New WaitListCriteriaNode() With {.PriorityLevel = "Risk Score < " & criteria.RiskScore.Value.ToString(), .Parent = parent, .NodeType = WaitListCriteria.NodeType.RiskScore, .NodeTypeValue = criteria.RiskScore.Value, .CompareType = 2}
                        Dim skew = New WaitListCriteriaNode() With {.PriorityLevel = "Risk Score >= " & criteria.RiskScore.Value.ToString(), .Parent = parent, .NodeType = WaitListCriteria.NodeType.RiskScore, .NodeTypeValue = criteria.RiskScore.Value, .CompareType = 3}
                        parent.Children.Add(sequence)
                        parent.Children.Add(skew)
                        skew.ParticipationCount = SetNodeParticipationCount(skew, depth, criteria, setting, maxDepth)
                        sequence.ParticipationCount = SetNodeParticipationCount(sequence, depth, criteria, setting, maxDepth)
                        NodeCount += (skew.ParticipationCount + sequence.ParticipationCount)
                    Else
                        Dim RiskScoreNode = New WaitListCriteriaNode() With {.PriorityLevel = "All Risk Scores", .Parent = parent, .NodeType = WaitListCriteria.NodeType.RiskScore, .NodeTypeValue = 0, .CompareType = 3}
                        parent.Children.Add(RiskScoreNode)
                        RiskScoreNode.ParticipationCount = SetNodeParticipationCount(RiskScoreNode, depth, criteria, setting, maxDepth)
                        NodeCount += RiskScoreNode.ParticipationCount
                    End If
                Else
                    NodeCount = BuildTree(parent, depth + 1, criteria, setting, maxDepth + 1)
                End If
            Case setting.HighRiskPriority
                If setting.HighRiskActive Then
                    ' These nodes carry no value, only compare 5 or 4; Not High Risk is added
                    ' first, and the walk's stop check relies on meeting siblings in that order.
                    Dim HighRiskNode = New WaitListCriteriaNode() With {.PriorityLevel = "Not High Risk", .Parent = parent, .NodeType = WaitListCriteria.NodeType.HighRisk, .CompareType = 5}
                    Dim HighRiskNode2 = New WaitListCriteriaNode() With {.PriorityLevel = "High Risk", .Parent = parent, .NodeType = WaitListCriteria.NodeType.HighRisk, .CompareType = 4}
                    parent.Children.Add(HighRiskNode)
                    parent.Children.Add(HighRiskNode2)
                    HighRiskNode2.ParticipationCount = SetNodeParticipationCount(HighRiskNode2, depth, criteria, setting, maxDepth)
                    HighRiskNode.ParticipationCount = SetNodeParticipationCount(HighRiskNode, depth, criteria, setting, maxDepth)
                    NodeCount += HighRiskNode.ParticipationCount + HighRiskNode2.ParticipationCount
                Else
                    NodeCount = BuildTree(parent, depth + 1, criteria, setting, maxDepth + 1)
                End If

            Case setting.AgePriority
                If setting.AgeActive Then
                    ' Any age part being set splits on the date of birth; missing parts print as
                    ' 0, e.g. only 2 years gives Age >= 2 Years, 0 Months, 0 Days.
                    If criteria.AgeInYear IsNot Nothing Or criteria.AgeInMonth IsNot Nothing Or criteria.AgeInDay IsNot Nothing Then
                        Dim lookup = String.Format("{0} Years, {1} Months, {2} Days", criteria.AgeInYear.GetValueOrDefault(), criteria.AgeInMonth.GetValueOrDefault(), criteria.AgeInDay.GetValueOrDefault())
                        Dim OlderAgeNode = New WaitListCriteriaNode() With {.PriorityLevel = "Age >= " & lookup, .Parent = parent, .NodeType = WaitListCriteria.NodeType.Age, .CompareType = 2, .NodeTypeValue = criteria.DateOfBirth}
                        Dim YoungerAgeNode = New WaitListCriteriaNode() With {.PriorityLevel = "Age < " & lookup, .Parent = parent, .NodeType = WaitListCriteria.NodeType.Age, .CompareType = 3, .NodeTypeValue = criteria.DateOfBirth}
                        parent.Children.Add(OlderAgeNode)
                        parent.Children.Add(YoungerAgeNode)
                        YoungerAgeNode.ParticipationCount = SetNodeParticipationCount(YoungerAgeNode, depth, criteria, setting, maxDepth)
                        OlderAgeNode.ParticipationCount = SetNodeParticipationCount(OlderAgeNode, depth, criteria, setting, maxDepth)
                        NodeCount += OlderAgeNode.ParticipationCount + YoungerAgeNode.ParticipationCount
                    Else
                        Dim AgeNode = New WaitListCriteriaNode() With {.PriorityLevel = "All Ages", .Parent = parent, .NodeType = WaitListCriteria.NodeType.Age, .NodeTypeValue = DateTime.MaxValue, .CompareType = 2}
                        parent.Children.Add(AgeNode)
                        AgeNode.ParticipationCount = SetNodeParticipationCount(AgeNode, depth, criteria, setting, maxDepth)
                        NodeCount += AgeNode.ParticipationCount
                    End If
                Else
                    NodeCount = BuildTree(parent, depth + 1, criteria, setting, maxDepth + 1)
                End If
        End Select
        Return NodeCount
    End Function

    Private Shared Function SetNodeParticipationCount(node As WaitListCriteriaNode, depth As Integer, criteria As WaitOrCallListCriteria, setting As WaitListCriteriaSetting, maxDepth As Integer) As Integer
        ' A node at or past the last active level is a leaf and its count comes from one
        ' Participation query; otherwise its count is the sum BuildTree returns for its subtree.
        If depth >= maxDepth Then
            Dim criterias As New List(Of Tuple(Of Integer, Object, Integer))
            ' The tuples run from the leaf upward and end with the bare root's default type,
            ' Nothing value and compare 0.
            Do Until node Is Nothing
                criterias.Add(New Tuple(Of Integer, Object, Integer)(node.NodeType, node.NodeTypeValue, node.CompareType))
                node = node.Parent
            Loop
            Return Participation.GetParticipationCountByWaitListCriterias(criteria.StateAgencyID, criteria.LocalAgencyID, criteria.ClinicID, criterias)
        Else
            Return BuildTree(node, depth + 1, criteria, setting, maxDepth)
        End If
    End Function

    ''' <summary>
    ''' Returns whether a category and a priority ID may share a path; priorities not listed accept
    ''' every category, e.g. priority 4 with category 5 returns False, so that pair gets no node.
    ''' </summary>
    Private Shared Function AllowCategoryAndPriorityCombination(categoryID As Integer, priorityID As Integer) As Boolean
        Select Case priorityID
            Case 6 'Priority 6 aka First/Next Available. Only allowed for Returning
                Return categoryID = 3
            Case 3, 5 'Priority 3 aka Next Call/ Opt Out of Returning.
                Return categoryID = 3 Or categoryID = 5
            Case 4 'Priority 4 aka VIP.
                Return categoryID <> 5
            Case 2 'Priority 2 aka Registration. Only for New
                Return categoryID = 4
            Case 1 'Priority 1 aka Translation. Not available for Returning and Active
                Return categoryID <> 3 And categoryID <> 5
            Case Else
                Return True
        End Select
    End Function

    ''' <summary>
    ''' Depth here counts real levels only, because inactive positions left no nodes, so the active
    ''' count without BuildTree's increases is the right bound.
    ''' </summary>
    Shared Function CalculateParticipationCount(nodes As List(Of WaitListCriteriaNode), criteria As WaitOrCallListCriteria, setting As WaitListCriteriaSetting) As Integer
        'Max Tree Depth
        Dim MaxDepth As Integer = CalculateTreeDepth(setting)

        'Build that Tree to use for Computing Participation Count
        Dim RootNode = New WaitListCriteriaNode() With {.Children = nodes}
        'Compute Participation Count
        Return CalculateNodeParticipationCount(RootNode, criteria, 1, MaxDepth)
    End Function

    ''' <summary>
    ''' Sums the participation count for each of the immediate child Node given in node given and it's to be done at each level of nodes.
    ''' Uses DFS under-the-hood.
    ''' </summary>
    ''' <param name="node">The node for which the count is being applied.</param>
    ''' <param name="criteria">Current criteria which need to verify with each of child node available and getting criteria to apply for each child node.</param>
    ''' <param name="depth">Current level of nodes</param>
    ''' <param name="maxDepth">maximum level of nodes</param>
    Private Shared Function CalculateNodeParticipationCount(node As WaitListCriteriaNode, criteria As WaitOrCallListCriteria, depth As Integer, maxDepth As Integer) As Integer
        Dim givenCriteria As WaitOrCallListCriteria
        Dim givenNode As WaitListCriteriaNode
        Dim sum As Integer = 0
        ' Children are visited in the order BuildTree added them, and each Exit For below drops
        ' the current child and every later sibling from the sum.
        For Each child In node.Children
            givenCriteria = criteria
            givenNode = child
            Select Case child.NodeType
                Case WaitListCriteria.NodeType.WICCategory
                    ' Single throws unless exactly one category matches each ID; when the
                    ' criteria's category comes earlier in CategoriesInOrder than this child's,
                    ' the walk ends, so only categories up to the criteria's own are counted.
                    If criteria.WICCategoryID.HasValue AndAlso CategoriesInOrder.IndexOf(CategoriesInOrder.Where(Function(o) o.ID = criteria.WICCategoryID.Value).Single()) < CategoriesInOrder.IndexOf(CategoriesInOrder.Where(Function(o) o.ID = CInt(child.NodeTypeValue)).Single()) Then Exit For
                    ' For a category earlier than the criteria's, the subtree is summed through
                    ' relaxed criteria and a relaxed copy, which loosen the level below; the
                    ' criteria's own category takes the normal recursion.
                    If criteria.WICCategoryID.HasValue AndAlso CategoriesInOrder.IndexOf(CategoriesInOrder.Where(Function(o) o.ID = criteria.WICCategoryID.Value).Single()) > CategoriesInOrder.IndexOf(CategoriesInOrder.Where(Function(o) o.ID = CInt(child.NodeTypeValue)).Single()) And child.Children.Count > 0 Then
                        givenCriteria = CalculateRelaxedCriteriaForAllNodesOfLesserDepth(criteria, child.Children(0).NodeType)
                        givenNode = CalculateRelaxedNodeValuesForAllNodesOfLesserDepth(child, child.Children(0).NodeType)
                    End If
                Case WaitListCriteria.NodeType.Priority
                    ' Example with criteria priority 3: child 4 is summed relaxed, child 3
                    ' recurses normally, and reaching child 2 ends the walk.
                    If criteria.PriorityLevelID.HasValue AndAlso CInt(child.NodeTypeValue) < criteria.PriorityLevelID.Value Then Exit For
                    If (criteria.PriorityLevelID.HasValue AndAlso CInt(child.NodeTypeValue) > criteria.PriorityLevelID.Value) And child.Children.Count > 0 Then
                        givenCriteria = CalculateRelaxedCriteriaForAllNodesOfLesserDepth(criteria, child.Children(0).NodeType)
                        givenNode = CalculateRelaxedNodeValuesForAllNodesOfLesserDepth(child, child.Children(0).NodeType)
                    End If
                Case WaitListCriteria.NodeType.Age
                    ' With a date of birth set, the walk stops at the compare 3 node, which comes
                    ' after the compare 2 node, so only the Age >= side is summed.
                    If criteria.DateOfBirth IsNot Nothing And child.CompareType = 3 Then Exit For
                Case WaitListCriteria.NodeType.RiskScore
                    ' With a score set, the walk stops at the compare 3 node, either the >= side
                    ' or the catch-all, so only the < side is summed.
                    If criteria.RiskScore IsNot Nothing And child.CompareType = 3 Then Exit For
                Case WaitListCriteria.NodeType.HighRisk
                    ' When the criteria is not high risk, with Nothing counted as False, the walk
                    ' stops at the High Risk node that follows Not High Risk.
                    If Not criteria.HighRisk.GetValueOrDefault() And child.CompareType = 4 Then Exit For
            End Select
            ' Recursion goes into givenNode, which may be the relaxed copy. A childless node, such
            ' as a child of the relaxed copy above maxDepth, adds its stored count as the leaves do.
            If depth < maxDepth AndAlso child.Children IsNot Nothing AndAlso child.Children.Count > 0 Then
                sum += CalculateNodeParticipationCount(givenNode, givenCriteria, depth + 1, maxDepth)
            Else
                sum += child.ParticipationCount
            End If
        Next
        Return sum
    End Function

    ''' <summary>
    ''' One level for each active criterion; e.g. category, priority and age active gives 3.
    ''' </summary>
    Private Shared Function CalculateTreeDepth(setting As WaitListCriteriaSetting) As Integer
        Dim MaxDepth As Integer = 0
        If setting.PriorityLevelActive Then MaxDepth += 1
        If setting.WICCategoryActive Then MaxDepth += 1
        If setting.AgeActive Then MaxDepth += 1
        If setting.HighRiskActive Then MaxDepth += 1
        If setting.RiskScoreActive Then MaxDepth += 1
        Return MaxDepth
    End Function

    Private Shared Function CalculateRelaxedCriteriaForAllNodesOfLesserDepth(GivenCriteria As WaitOrCallListCriteria, ChildNodeType As WaitListCriteria.NodeType) As WaitOrCallListCriteria
        ' Starting from a full copy means only the field for the level below changes, set to the
        ' value the inline comments give for that criterion.
        Dim RelaxedCriteria = New WaitOrCallListCriteria()
        GivenCriteria.CreateCopy(RelaxedCriteria)
        Select Case ChildNodeType
            Case WaitListCriteria.NodeType.WICCategory 'CategoryID = NeverEnrolled i.e. Least Category
                RelaxedCriteria.WICCategoryID = 4
            Case WaitListCriteria.NodeType.Priority 'PriorityLevelID = Least Priority
                RelaxedCriteria.PriorityLevelID = 1
            Case WaitListCriteria.NodeType.Age 'Age <= 90 YR i.e. Oldest Age
                RelaxedCriteria.AgeInYear = 90
            Case WaitListCriteria.NodeType.RiskScore 'Risk Score >= Minimum Risk Score Possible
                RelaxedCriteria.RiskScore = 0
            Case WaitListCriteria.NodeType.HighRisk 'Not High Risk
                RelaxedCriteria.HighRisk = False
        End Select
        Return RelaxedCriteria
    End Function

    ''' <summary>
    ''' The copy holds one layer of children, and they have no children of their own, so the walk
    ''' adds each copied child's stored count.
    ''' </summary>
    Private Shared Function CalculateRelaxedNodeValuesForAllNodesOfLesserDepth(GivenNode As WaitListCriteriaNode, ChildNodeType As WaitListCriteria.NodeType) As WaitListCriteriaNode
        Dim RelaxedNode = New WaitListCriteriaNode()
        GivenNode.CreateCopy(RelaxedNode)
        If GivenNode.Children IsNot Nothing Then
            ' Only the copy's children change, so the built tree keeps its values; priority value
            ' 1 against relaxed priority 1, or compare 1, matches none of the walk's stop checks,
            ' so each of these copied children is summed.
            For Each child In RelaxedNode.Children
                Select Case ChildNodeType
                    Case WaitListCriteria.NodeType.WICCategory
                        child.NodeTypeValue = WicCategory.I
                    Case WaitListCriteria.NodeType.Priority 'PriorityLevelID <= Least Priority
                        child.NodeTypeValue = 1
                    Case WaitListCriteria.NodeType.RiskScore, WaitListCriteria.NodeType.Age, WaitListCriteria.NodeType.HighRisk
                        child.CompareType = 1
                End Select
            Next
        End If
        Return RelaxedNode
    End Function
#End Region

#Region "Methods"
    ''' <summary>
    ''' Copies this node's values and one level of children into ToThis; the child copies get fresh
    ''' empty lists and no Parent, and ToThis keeps its own Parent.
    ''' </summary>
    Public Sub CreateCopy(ByRef ToThis As WaitListCriteriaNode)
        ToThis.NodeType = NodeType
        ToThis.NodeTypeValue = NodeTypeValue
        ToThis.PriorityLevel = PriorityLevel
        ToThis.ParticipationCount = ParticipationCount
        ToThis.CompareType = CompareType
        If Children IsNot Nothing Then
            ToThis.Children = New List(Of WaitListCriteriaNode)
            For Each child In Children
                Dim tempChild As New WaitListCriteriaNode
                tempChild.CompareType = child.CompareType
                tempChild.NodeType = child.NodeType
                tempChild.NodeTypeValue = child.NodeTypeValue
                tempChild.ParticipationCount = child.ParticipationCount
                tempChild.PriorityLevel = child.PriorityLevel
                ToThis.Children.Add(tempChild)
            Next
        End If
    End Sub
#End Region
End Class
