Imports Tormevo.Framework.ExtensionMethods
Imports Tormevo.Model.Lookup
Imports System.Runtime.Serialization

Partial Public Class Algorithm
    Inherits ModelBase

#Region "Properties"
    ''' <summary>
    ''' The domain ID for this algorithm.
    ''' </summary>
    ''' <value>ID corresponding to <see cref="M:Tormevo.Model.Lookup.AlgorithmDomain.Domain"/></value>
    ''' <returns>ID corresponding to <see cref="M:Tormevo.Model.Lookup.AlgorithmDomain.Domain"/></returns>
    ''' <remarks>ID corresponding to <see cref="M:Tormevo.Model.Lookup.AlgorithmDomain.Domain"/></remarks>
    <DataMember>
    Public Property ctAlgorithmDomainID As Integer

    ''' <summary>
    ''' Descriptive name for algorithm.
    ''' </summary>
    ''' <value>String of algorithm name as it will be displayed to end-user</value>
    ''' <returns>String of algorithm name as it will be displayed to end-user</returns>
    ''' <remarks>Name should be unique within domain</remarks>
    <DataMember>
    Public Property Name As String

    ''' <summary>
    ''' The algorithm expressed in infix notation, a string that can be displayed, for instance, to the end-user.
    ''' </summary>
    ''' <value><see cref="String"/> containing formula expressed in report-friendly fashion</value>
    ''' <returns><see cref="String"/> containing formula expressed in report-friendly fashion</returns>
    ''' <remarks>Should contain display values for placeholders, functions, etc.</remarks>
    <DataMember>
    Public Property AlgorithmDisplay As String

    ''' <summary>
    ''' Indicates that this record has been marked as deleted.
    ''' </summary>
    ''' <value>The deleted status of this record.</value>
    ''' <returns>True if deleted false otherwise.</returns>
    <DataMember>
    Public Property IsDeleted As Boolean

    ''' <summary>
    ''' CommentThreadID for storing comments
    ''' </summary>
    ''' <value><see cref="Nullable(Of Integer)"/> containing ID corresponding to <see cref="M:Tormevo.Model.CommentThread.CommentThreadID"/></value>
    ''' <returns><see cref="Nullable(Of Integer)"/> containing ID corresponding to <see cref="M:Tormevo.Model.CommentThread.CommentThreadID"/></returns>
    ''' <remarks>ID corresponding to <see cref="M:Tormevo.Model.CommentThread.CommentThreadID"/></remarks>
    <DataMember>
    Public Property CommentThreadID As Integer?

    ''' <summary>
    ''' Formula expressed top to bottom, infix notation.
    ''' </summary>
    ''' <value><see cref="List(Of AlgorithmStack)"/> containing infix expression of algorithm formula</value>
    ''' <returns><see cref="List(Of AlgorithmStack)"/> containing infix expression of algorithm formula</returns>
    ''' <remarks>Placeholders, numbers operators, etc. are entered
    ''' into the list in infix order</remarks>
    <DataMember>
    Public Property AlgorithmStack As List(Of AlgorithmStack)

    ''' <summary>
    ''' Value indicating how to derive a value for a placeholder
    ''' </summary>
    ''' <value><see cref="M:Tormevo.Model.Algorithm.EvaluatePlaceholder"/> to use for placeholder evaluations</value>
    ''' <returns><see cref="M:Tormevo.Model.Algorithm.EvaluatePlaceholder"/> to use for placeholder evaluations</returns>
    ''' <remarks>Only set when
    ''' executing a formula during which placeholder values are needed
    ''' </remarks>
    Protected Property PlaceholderEvaluator As EvaluatePlaceholder

    ''' <summary>
    ''' Formula expressed as stack of operands and operators in postfix notation.
    ''' </summary>
    ''' <value><see cref="List(Of AlgorithmStack)"/> containing the formula converted from infix</value>
    ''' <returns><see cref="List(Of AlgorithmStack)"/> containing the converted formula</returns>
    Protected ReadOnly Property PostfixInstructions As List(Of AlgorithmStack)
        Get
            ' The postfix form is built on first use and cached for the life of the instance,
            ' so later changes to AlgorithmStack are not reflected in it. Building it can
            ' throw ApplicationException for mismatched parentheses or a misplaced comma.
            If m_PostfixInstructions Is Nothing Then
                m_PostfixInstructions = ConvertInfixToPostfix(AlgorithmStack)
            End If
            Return m_PostfixInstructions
        End Get
    End Property
    Private m_PostfixInstructions As List(Of AlgorithmStack)
#End Region

#Region "Model Saving/Deleting"
    ''' <summary>
    ''' Adds a new algorithm and formula to the database or updates an existing one as a single transactional event.
    ''' </summary>
    ''' <remarks><list type="bullet">
    ''' <item>See:  <seealso cref="M:Tormevo.Data_Services.DataServices.AddOrUpdateAlgorithm"/></item>
    ''' </list></remarks>
    Public Sub Save()
        ' The returned ID is written back, so after an add this instance carries the newly
        ' assigned ID.
        ID = DataServicesFactory.GetFinanceDataService().AddOrUpdateAlgorithm(Me)
    End Sub

    ''' <summary>
    ''' Validates information within this algorithm to confirm that it can be saved.
    ''' </summary>
    ''' <param name="message">Message that algorithm is not valid</param>
    ''' <returns>True if the algorithm instance is valid; false otherwise.</returns>
    ''' <remarks>Value of parameter <paramref name="message"/> not meaningful if return value is True</remarks>
    Public Function Validate(ByRef message As String) As Boolean
        ' Only domain IDs 1 through 3 pass; any other value fails here.
        If ctAlgorithmDomainID < 1 Or _
           ctAlgorithmDomainID > 3 Then
            message = "Invalid algorithm domain ID."
            Return False
        ElseIf String.IsNullOrWhiteSpace(Name) Then
            message = "Name must be given."
            Return False
        ElseIf String.IsNullOrWhiteSpace(AlgorithmDisplay) Then
            message = "Algorithm text display must be given."
            Return False
        ElseIf AlgorithmStack Is Nothing OrElse AlgorithmStack.Count = 0 Then
            message = "No formula entered."
            Return False
        Else
            ' Each item must carry at least one of operand, function, operator or placeholder
            ' before the neighbour checks below read those fields.
            For Each item As AlgorithmStack In AlgorithmStack
                If Not ValidateStackObject(item) Then
                    message = "Invalid formula item."
                    Return False
                End If
            Next

            ' The neighbour checks run first so that common mistakes get a specific message.
            ' The postfix check after them only reports "Invalid formula."
            If Not ValidateInfixFormulaOperators(AlgorithmStack, message) Then
                Return False
            Else
                ' Only ApplicationException is caught. ConvertInfixToPostfix raises it with a
                ' message that can be passed back as is, such as mismatched parentheses.
                Try
                    ' This trial conversion is not stored in m_PostfixInstructions, so
                    ' Validate never fills the cache that PerformCalculation uses.
                    Dim test As List(Of AlgorithmStack) = ConvertInfixToPostfix(Me.AlgorithmStack)
                    If Not ValidatePostfixFormulaExecution(test) Then
                        message = "Invalid formula."
                        Return False
                    End If
                Catch ex As ApplicationException
                    message = ex.Message
                    Return False
                End Try

                Return True
            End If
        End If
    End Function
#End Region

#Region "Model Fetching"
    ''' <summary>
    ''' Static method that returns the names and algorithm ids for algorithms in a domain.
    ''' </summary>
    ''' <param name="domainID">One of the domains enumerated in <see cref="M:Tormevo.Model.Lookup.AlgorithmDomain.Domain"/></param>
    ''' <returns>Dictionary of algorithms in this domain.  Key is an algorithm ID and the
    ''' corresponding value will be the name of the algorithm.</returns>
    ''' <remarks><list type="bullet">
    ''' <item>No parameter validation as this is for internally-receivable parameters only.</item>
    ''' <item>See: <seealso cref="M:Tormevo.Data_Services.DataServices.GetAlgorithmNamesByDomainID"/></item>
    ''' </list></remarks>
    ''' <exception cref="M:System.ArgumentException">Invalid algorithm domain</exception>
    Public Shared Function GetNamesByAlgorithmDomainIDIncludeCustom(ByVal domainID As AlgorithmDomain.Domain) As Dictionary(Of Integer, String)
        Dim retVal As Dictionary(Of Integer, String) = DataServicesFactory.GetFinanceDataService().GetAlgorithmNamesByDomainID(domainID)

        '**How hacky.  I swear we will come up with something to have client enhancements automated in the future.
        '**DO NOT REMOVE!

        '**Here is the hack: NC caseloads have largely been handled by making changes to the underlying legacy algorithm
        '**stored procedures on the database.  This has worked with legacy algorithms IDs by minimizing the changes to
        '**the inputs or outputs of the procedures, while modifying the funding derivations. NC now has all it's funding
        '**by Clinics, rather than PPC, so we need to modify the underlying algorithm.  This involves modifying the inputs
        '**to the PPC Capacity Algorithm, another legacy algorithm, and modifying how the PPC Capacity Algorithm is used in queries.

        '**This change would bury the NC changes deep into the query logic, into a place that nobody would look for them.  And so it was
        '**decided to implement a query strategy adjustments.  It has to be done externally to avoid breaking other states, since these
        '**algorithms are technically NC algorithms, but are used by all states.  It is a hack, but it separates the logic from the application
        '**and puts it into the data layer, which has always been the domain of hacks that make things work.

        '**Thus, we here simply add a dummy algorithm that the client will use and the server will get the value from the database without a 
        '**call and have it return zero, simulating how we want to query in the new way.

        Dim stateAgencyID As Integer = AppUser.GetStateAgencyID()
        ' The state agency is looked up for the current user on every call.
        Dim stateAgency As StateAgency = StateAgency.GetStateAgencyByID(stateAgencyID)
        Dim stateID = stateAgency.StateID
        Dim ncStateID = (From st In Configuration.Current.AddressStates Where st.Abbreviation = "NC").Select(Function(o) o.ID)
        ' Single evaluates the query here and throws InvalidOperationException unless exactly
        ' one configured state has the abbreviation NC. The custom entry is added only for
        ' that state and only in the Caseload domain.
        If stateID = ncStateID.Single Then
            If domainID = AlgorithmDomain.Domain.Caseload Then
                ' Dictionary.Add throws ArgumentException if the data service already returned
                ' the key Integer.MinValue. GetFormula resolves non-positive IDs against
                ' CustomAlgorithms rather than the database.
                retVal.Add(Integer.MinValue, CustomAlgorithms.NCCaseloadFormula.StringValue)
            End If
        End If

        Return retVal
    End Function

    ''' <summary>
    ''' Static method that returns the names and algorithm ids for algorithms in a domain.
    ''' </summary>
    ''' <param name="domainID">One of the domains enumerated in <see cref="M:Tormevo.Model.Lookup.AlgorithmDomain.Domain"/></param>
    ''' <returns>Dictionary of algorithms in this domain.  Key is an algorithm ID and the
    ''' corresponding value will be the name of the algorithm.</returns>
    ''' <remarks><list type="bullet">
    ''' <item>No parameter validation as this is for internally-receivable parameters only.</item>
    ''' <item>See: <seealso cref="M:Tormevo.Data_Services.DataServices.GetAlgorithmNamesByDomainID"/></item>
    ''' </list></remarks>
    ''' <exception cref="M:System.ArgumentException">Invalid algorithm domain</exception>
    Public Shared Function GetNamesByAlgorithmDomainID(ByVal domainID As AlgorithmDomain.Domain) As Dictionary(Of Integer, String)
        Return DataServicesFactory.GetFinanceDataService().GetAlgorithmNamesByDomainID(domainID)
    End Function

    ''' <summary>
    ''' Static method that returns the full POCO objects for algorithms in a domain.
    ''' </summary>
    ''' <param name="domainID">One of the domains enumerated in <see cref="M:Tormevo.Model.Lookup.AlgorithmDomain.Domain"/></param>
    ''' <returns>List of algorithms in this domain.  </returns>
    ''' <remarks><list type="bullet">
    ''' <item>No parameter validation as this is for internally-receivable parameters only.</item>
    ''' <item>See: <seealso cref="M:Tormevo.Data_Services.DataServices.GetAlgorithmsByAlgorithmDomainID"/></item>
    ''' </list></remarks>
    ''' <exception cref="M:System.ArgumentException">Invalid algorithm domain</exception>
    Public Shared Function GetAlgorithmsByAlgorithmDomainID(ByVal domainID As AlgorithmDomain.Domain) As List(Of Algorithm)
        Return DataServicesFactory.GetFinanceDataService().GetAlgorithmsByAlgorithmDomainID(domainID)
    End Function

    ''' <summary>
    ''' Gets an algorithm given its ID.
    ''' </summary>
    ''' <param name="algorithmID">ID of algorithm to find</param>
    ''' <returns>The given algorithm if found, Nothing otherwise</returns>
    ''' <remarks>Always checked before an update operation.  If Nothing returned,
    ''' attempting to set this method's return value to this instance would indicate
    ''' that an add should be performed.
    ''' </remarks>
    Public Shared Function GetByID(ByVal algorithmID As Integer) As Algorithm
        Return DataServicesFactory.GetFinanceDataService().GetAlgorithmByID(algorithmID)
    End Function

    ''' <summary>
    ''' Static method that returns whether a possible name is already used for an algorithm in a domain.
    ''' </summary>
    ''' <param name="name">Possible algorithm name to verify</param>
    ''' <param name="domainID">One of the domains enumerated in <see cref="M:Tormevo.Model.Lookup.AlgorithmDomain.Domain"/></param>
    ''' <returns>True if name is already used </returns>
    ''' <remarks><list type="bullet">
    ''' <item>No parameter validation as this is for internally-receivable parameters.</item>
    ''' <item>See: <seealso cref="M:Tormevo.Data_Services.DataServices.IsDuplicateAlgorithmName"/></item>
    ''' </list></remarks>
    Public Shared Function IsDuplicateName(ByVal name As String, ByVal domainID As AlgorithmDomain.Domain) As Boolean
        Return DataServicesFactory.GetFinanceDataService().IsDuplicateAlgorithmName(name, domainID)
    End Function

    ''' <summary>
    ''' Static method to get an algorithm's formula
    ''' </summary>
    ''' <param name="algorithmID">Algorithm to get the formula of</param>
    ''' <returns>String indicating the infix formula of the algorithm</returns>
    ''' <remarks><list type="bullet">
    ''' <item>See: <seealso cref="M:Tormevo.Data_Services.DataServices.GetAlgorithmFormula"/></item>
    ''' </list></remarks>        
    Public Shared Function GetFormula(ByVal algorithmID As Integer) As String
        ' Only positive IDs are looked up in the database. Zero and negative IDs are matched
        ' against the values of CustomAlgorithms and answered with that member's StringValue.
        ' Any other ID gives "N/A" rather than an exception.
        If (algorithmID > 0) Then
            Return DataServicesFactory.GetFinanceDataService().GetAlgorithmFormula(algorithmID)
        ElseIf CType([Enum].GetValues(GetType(CustomAlgorithms)), Integer()).Contains(algorithmID) Then
            Return CType(algorithmID, CustomAlgorithms).StringValue
        Else
            Return "N/A"
        End If
    End Function
#End Region

#Region "Model Deleting"
    ''' <summary>
    ''' Given algorithm ID, deletes a given algorithm and its formula from the system.
    ''' </summary>
    ''' <param name="algorithmID">ID of algorithm to delete</param>
    ''' <remarks><list type="bullet">
    ''' <item>See: <seealso cref="M:Tormevo.Data_Services.DataServices.DeleteAlgorithmByID"/></item>
    ''' </list></remarks>
    Public Shared Sub DeleteByID(ByVal algorithmID As Integer)
        DataServicesFactory.GetFinanceDataService().DeleteAlgorithmByID(algorithmID)
    End Sub
#End Region

#Region "Private Methods"
    ''' <summary>
    ''' Static method to validate formula operators for proper order
    ''' and that the correct number of operands exists.
    ''' </summary>
    ''' <param name="formula">Formula to verify</param>
    ''' <returns>True if the arrangement of operand is logically valid, false otherwise</returns>
    ''' <remarks>Function verifies that operands appear in logical order e.g.
    '''(n1 - n2) / (n4 - n5)
    '''is epxressed 
    '''...+  ( ) -  ( ) /  ( ) -  ( )
    '''</remarks>
    Private Shared Function ValidateInfixFormulaOperators(ByVal formula As List(Of AlgorithmStack),
                                                          ByRef message As String) As Boolean
        Dim prevStack As AlgorithmStack
        Dim nextStack As AlgorithmStack
        ' Each item is checked only against its immediate neighbours. Parenthesis balance and
        ' comma placement are left to ConvertInfixToPostfix.
        For iItem As Integer = 0 To formula.Count - 1
            prevStack = If(iItem > 0, formula(iItem - 1), Nothing)
            nextStack = If(iItem < (formula.Count - 1), formula(iItem + 1), Nothing)
            With formula(iItem)
                ' A binary operator can never be first or last. Its left neighbour must end a
                ' value (operand, placeholder, close parenthesis or percentage), and its right
                ' neighbour must start one (operand, placeholder, function or open
                ' parenthesis). So 2 + * 3 and (+ 3) both fail.
                If .ctAlgorithmOperatorID IsNot Nothing AndAlso
                   AlgorithmOperator.IsBinaryOperator(.ctAlgorithmOperatorID) Then
                    If Not (prevStack Is Nothing Or nextStack Is Nothing) AndAlso
                       (prevStack.ctAlgorithmPlaceholderID IsNot Nothing Or prevStack.Operand IsNot Nothing Or
                        (prevStack.ctAlgorithmOperatorID IsNot Nothing AndAlso
                         (prevStack.ctAlgorithmOperatorID = AlgorithmOperator.Operator.RightParenthesis Or
                         prevStack.ctAlgorithmOperatorID = AlgorithmOperator.Operator.Percentage))) AndAlso
                        (nextStack.ctAlgorithmPlaceholderID IsNot Nothing Or nextStack.ctAlgorithmFunctionID IsNot Nothing Or
                         nextStack.Operand IsNot Nothing Or
                         (nextStack.ctAlgorithmOperatorID IsNot Nothing AndAlso
                         nextStack.ctAlgorithmOperatorID = AlgorithmOperator.Operator.LeftParenthesis)) Then
                        'Item is a binary operator good
                    Else
                        message = "Formula operators out of order."
                        Return False
                    End If
                ' Two values may not be adjacent. Input like 2 3, or a placeholder next to a
                ' number, fails even though each item is valid on its own.
                ElseIf .Operand IsNot Nothing Or .ctAlgorithmPlaceholderID IsNot Nothing Then
                    If (prevStack IsNot Nothing AndAlso (prevStack.Operand IsNot Nothing Or prevStack.ctAlgorithmPlaceholderID IsNot Nothing)) Or
                        (nextStack IsNot Nothing AndAlso (nextStack.Operand IsNot Nothing Or nextStack.ctAlgorithmPlaceholderID IsNot Nothing)) Then
                        message = "Formula operands are out of order."
                        Return False
                    End If
                ' A function must be the first item or follow an open parenthesis or a binary
                ' operator, and an open parenthesis must come directly after it, as in 2 *
                ' MAX(a, b).
                ElseIf .ctAlgorithmFunctionID IsNot Nothing Then
                    If (prevStack IsNot Nothing AndAlso (prevStack.ctAlgorithmOperatorID Is Nothing OrElse
                        prevStack.ctAlgorithmOperatorID <> AlgorithmOperator.Operator.LeftParenthesis AndAlso
                        Not (AlgorithmOperator.IsBinaryOperator(prevStack.ctAlgorithmOperatorID)))) OrElse
                       (nextStack Is Nothing OrElse Not (nextStack.ctAlgorithmOperatorID IsNot Nothing AndAlso
                        nextStack.ctAlgorithmOperatorID = AlgorithmOperator.Operator.LeftParenthesis)) Then
                        message = "Function out of place."
                        Return False
                    End If
                ' Only a literal number may precede the percent sign, because evaluation
                ' applies the percentage by dividing that literal by 100. A placeholder or
                ' closing parenthesis before it fails.
                ElseIf .ctAlgorithmOperatorID IsNot Nothing AndAlso .ctAlgorithmOperatorID = AlgorithmOperator.Operator.Percentage Then
                    'Need a number preceeding percent
                    If prevStack Is Nothing OrElse Not prevStack.Operand IsNot Nothing Then
                        message = "Percentage sign does not follow number."
                        Return False
                    End If
                End If
            End With
        Next

        Return True
    End Function

    ''' <summary>
    ''' Static method to validate whether a formula once converted to postfix
    ''' operates successfully on the stack
    ''' </summary>
    ''' <returns>True if formula processes successfully, false otherwise</returns>
    ''' <remarks>Function verifies that correct number of operands are given to functions
    ''' and that the stack can successfully produce a single result from the formula.</remarks>
    Private Shared Function ValidatePostfixFormulaExecution(ByVal formula As List(Of AlgorithmStack)) As Boolean
        ' This counts the values that would be on the evaluation stack without computing them.
        ' For 2 3 + 4 * the count runs 1, 2, 1, 2, 1 and ends at 1, so it passes; 2 3 4 + ends
        ' at 2 and fails. Percentage items are ignored because they do not change the count.
        Dim stackCount As Integer = 0
        For Each formulaItem As AlgorithmStack In formula
            With formulaItem
                If (.Operand IsNot Nothing) Or (.ctAlgorithmPlaceholderID IsNot Nothing) Then
                    stackCount += 1
                ElseIf .ctAlgorithmOperatorID IsNot Nothing AndAlso
                       .ctAlgorithmOperatorID <> AlgorithmOperator.Operator.Percentage Then
                    'All operators require two operands to be on the build stack to execute
                    If stackCount < 2 Then
                        ' Fewer than two values means an operator is missing an operand, as in
                        ' postfix 2 +.
                        Return False
                    Else
                        'Presume to have processed two arguments and pushed
                        'a result back to the stack
                        stackCount -= 1
                    End If
                ' Single throws InvalidOperationException when the function ID matches no
                ' configured function, or more than one. Validate catches only
                ' ApplicationException, so that exception reaches its caller.
                ElseIf .ctAlgorithmFunctionID IsNot Nothing Then
                    'All functions will result in a single value being calculated
                    'requiring a specific number of parameters
                    Dim functionParameterCount As Byte = (From _Function In Configuration.Current.AlgorithmFunctions
                                                          Where _Function.ID = .ctAlgorithmFunctionID
                                                          Select _Function.ParameterCount).Single
                    If stackCount < functionParameterCount Then
                        Return False
                    Else
                        ' A function pops its parameters and pushes one result, so the count
                        ' drops by the parameter count minus one. A two-parameter MAX takes
                        ' the count from 3 to 2.
                        stackCount -= (functionParameterCount - 1)
                    End If
                End If
            End With
        Next

        ' Exactly one value must remain, matching the check at the end of PerformCalculation.
        Return (stackCount = 1)
    End Function

    ''' <summary>
    ''' Instance method that determines whether a member of the stack is valid.
    ''' </summary>
    ''' <param name="stack">Member to validate</param>
    ''' <returns>True if the member contains valid information</returns>
    Private Function ValidateStackObject(ByVal stack As AlgorithmStack) As Boolean
        Return (Not (stack.Operand Is Nothing And stack.ctAlgorithmFunctionID Is Nothing And
                stack.ctAlgorithmOperatorID Is Nothing And stack.ctAlgorithmPlaceholderID Is Nothing)) Or
            (Not stack.Operand Is Nothing And (Not stack.ctAlgorithmFunctionID Is Nothing Or
                Not stack.ctAlgorithmOperatorID Is Nothing Or Not stack.ctAlgorithmPlaceholderID Is Nothing)) Or
            (Not stack.ctAlgorithmFunctionID Is Nothing And (Not stack.Operand Is Nothing Or
                Not stack.ctAlgorithmOperatorID Is Nothing Or Not stack.ctAlgorithmPlaceholderID Is Nothing)) Or
            (Not stack.ctAlgorithmOperatorID Is Nothing And (Not stack.Operand Is Nothing Or
                Not stack.ctAlgorithmFunctionID Is Nothing Or Not stack.ctAlgorithmPlaceholderID Is Nothing)) Or
            (Not stack.ctAlgorithmPlaceholderID Is Nothing And (Not stack.Operand Is Nothing Or
                Not stack.ctAlgorithmFunctionID Is Nothing Or Not stack.ctAlgorithmOperatorID Is Nothing))
    End Function

    ''' <summary>
    ''' Static method that converts a formula from infix to postfix notation.
    ''' </summary>
    ''' <param name="infix">Formula in infix notation appearing as a
    ''' logical set of steps that calculates to a value.</param>
    ''' <returns>Formula in postfix notation.</returns>
    Private Shared Function ConvertInfixToPostfix(
        ByVal infix As List(Of AlgorithmStack)) As List(Of AlgorithmStack)

        ' Null or empty input gives an empty list. Evaluating that list fails the
        ' single-result check at the end of PerformCalculation.
        If infix Is Nothing OrElse infix.Count = 0 Then
            Return New List(Of AlgorithmStack)(0)
        Else
            'Result list
            Dim output As List(Of AlgorithmStack) = New List(Of AlgorithmStack)(infix.Count)

            'Stack for reordering of input list to output list
            Dim buildStack = New Stack(Of AlgorithmStack)

            'Objects used for processing elements
            Dim formulaStack As AlgorithmStack
            ' Values go straight to output, and operators wait on buildStack until a closing
            ' parenthesis, a comma or a weaker operator moves them out. A function is pushed
            ' like an open parenthesis and is moved to output only after its closing
            ' parenthesis, so MAX(a, b) becomes a b MAX. An incoming operator whose
            ' associativity is Left first moves out any stacked binary operator of equal or
            ' higher precedence, so 2 * 3 + 4 becomes 2 3 * 4 +. One whose associativity is
            ' Right moves out only strictly higher ones.
            For Each formulaStack In infix
                With formulaStack
                    ' Percentage goes to output together with the values, so in postfix it
                    ' always sits right after the number it follows in infix.
                    ' PerformCalculation depends on that adjacency. For example, 15 % * P
                    ' becomes 15 % P *.
                    If (.ctAlgorithmOperatorID IsNot Nothing AndAlso
                        .ctAlgorithmOperatorID = AlgorithmOperator.Operator.Percentage) OrElse
                       (.Operand IsNot Nothing OrElse .ctAlgorithmPlaceholderID IsNot Nothing) Then
                        'If this formula item is a percentage value, an operand, or a placeholder
                        'to be evaluated, put it in the list
                        output.Add(formulaStack)
                    ElseIf (.ctAlgorithmFunctionID IsNot Nothing OrElse
                            (.ctAlgorithmOperatorID IsNot Nothing AndAlso
                             .ctAlgorithmOperatorID = AlgorithmOperator.Operator.LeftParenthesis)) Then
                        'Put an open parenthesis on the stack
                        buildStack.Push(formulaStack)
                    ElseIf (.ctAlgorithmOperatorID IsNot Nothing And
                            .ctAlgorithmOperatorID.Value = AlgorithmOperator.Operator.Comma) Then
                        'Comma denotes an end to one parameter and beginning of another parameter
                        'Remove stack items from the top of the stack
                        'until an open parenthesis is encountered.

                        'Before contiuning, a function should be on the top of the buildStack
                        If buildStack.Count = 0 Then
                            Throw New ApplicationException("Invalid formula. No parameters passed to function.")
                        End If
                        ' A comma flushes operators back to the nearest open parenthesis but
                        ' leaves that parenthesis in place, so each argument is complete
                        ' before the next one starts. MAX(a + 1, b) becomes a 1 + b MAX.
                        ' Reaching the bottom of the stack means the comma has no enclosing
                        ' parenthesis.
                        While Not (buildStack.Peek.ctAlgorithmOperatorID IsNot Nothing And
                                   buildStack.Peek.ctAlgorithmOperatorID.Value = AlgorithmOperator.Operator.LeftParenthesis)
                            output.Add(buildStack.Pop())
                            If buildStack.Count = 0 Then
                                Throw New ApplicationException("Invalid formula. Mismatched parentheses or misplaced comma.")
                            End If
                        End While
                    ElseIf (.ctAlgorithmOperatorID IsNot Nothing AndAlso
                        AlgorithmOperator.IsBinaryOperator(.ctAlgorithmOperatorID)) Then

                        'Deal with binary operators
                        'Put operators with higher precedence ahead of those with lower
                        'e.g:   put * and / before + and -
                        'Put operators with lower precedence higher in the stack

                        While buildStack.Count > 0 AndAlso
                             (buildStack.Peek.ctAlgorithmOperatorID IsNot Nothing AndAlso
                              AlgorithmOperator.IsBinaryOperator(buildStack.Peek.ctAlgorithmOperatorID)) AndAlso
                              ((AlgorithmOperator.GetOperatorAssociativity(.ctAlgorithmOperatorID) = AlgorithmOperator.Associativity.Left AndAlso
                                  (AlgorithmOperator.GetOperatorPrecedence(.ctAlgorithmOperatorID) <=
                                   AlgorithmOperator.GetOperatorPrecedence(buildStack.Peek.ctAlgorithmOperatorID))) OrElse
                              (AlgorithmOperator.GetOperatorAssociativity(.ctAlgorithmOperatorID) =
                                AlgorithmOperator.Associativity.Right AndAlso
                                  (AlgorithmOperator.GetOperatorPrecedence(.ctAlgorithmOperatorID) <
                                   AlgorithmOperator.GetOperatorPrecedence(buildStack.Peek.ctAlgorithmOperatorID))))
                            'Move the stack item to the list instead into the stack
                            output.Add(buildStack.Pop())
                        End While

                        'Have reached that point where operator to be processed
                        'has higher associativity than the top of the stack
                        'So push onto top of the stack for later processing
                        buildStack.Push(formulaStack)
                    ElseIf Not (.ctAlgorithmOperatorID Is Nothing) AndAlso
                        (.ctAlgorithmOperatorID = AlgorithmOperator.Operator.RightParenthesis) Then
                        'Remove stack items from the top of the stack
                        'until an open parenthesis is encountered.

                        'Before contiuning, a function should be on the top of the buildStack
                        If buildStack.Count = 0 Then
                            Throw New ApplicationException("Invalid formula. No parameters passed to function.")
                        End If
                        ' A closing parenthesis pops operators back to its matching open
                        ' parenthesis. Emptying the stack before one is found means there are
                        ' more closing than opening parentheses.
                        While (buildStack.Peek.ctAlgorithmOperatorID Is Nothing OrElse
                               buildStack.Peek.ctAlgorithmOperatorID <> AlgorithmOperator.Operator.LeftParenthesis)
                            output.Add(buildStack.Pop())
                            If buildStack.Count = 0 Then
                                Throw New ApplicationException("Invalid formula. Mismatched parentheses or misplaced comma.")
                            End If
                        End While

                        'Discard the open parenthesis
                        buildStack.Pop()

                        'A function owning the parentheses goes to the list
                        If buildStack.Count > 0 AndAlso buildStack.Peek.ctAlgorithmFunctionID IsNot Nothing Then
                            ' The function that owns these parentheses follows its arguments
                            ' in output, as in a b MAX.
                            output.Add(buildStack.Pop())
                        End If
                    End If
                End With
            Next

            ' After the last item, any special operator still on the stack is reported as
            ' mismatched parentheses. Everything else is appended in pop order, so with *
            ' ranked above +, 2 + 3 * 4 ends as 2 3 4 * +.
            While buildStack.Count > 0
                If buildStack.Peek.ctAlgorithmOperatorID IsNot Nothing AndAlso
                    AlgorithmOperator.IsSpecialOperator(buildStack.Peek.ctAlgorithmOperatorID) Then
                    Throw New ApplicationException("Invalid formula. Mismatched parentheses")
                Else
                    output.Add(buildStack.Pop())
                End If
            End While

            Return output
        End If
    End Function

    ''' <summary>
    ''' Performs the calculation on this formula.
    ''' </summary>
    ''' <returns>Value resultant from evaluating the formula.</returns>
    Protected Function PerformCalculation() As Decimal
        Dim theStack As New Stack(Of Nullable(Of Decimal))

        'Iterate through postfixInstructions
        'Maintain an execution stack of resultants

        For iInstruction As Integer = 0 To PostfixInstructions.Count - 1
            With PostfixInstructions(iInstruction)
                ' A literal that is immediately followed by the Percentage operator in the
                ' postfix list is divided by 100 before it is pushed, so 15 % becomes 0.15.
                ' Every branch below then skips the Percentage item itself. This relies on
                ' ConvertInfixToPostfix emitting the percent sign directly after its number.
                If .Operand IsNot Nothing Then
                    'Push operands onto the stack
                    '5/26/10:  Use of stack.push not report-friendly example
                    theStack.Push(If(iInstruction + 1 < PostfixInstructions.Count AndAlso
                        PostfixInstructions(iInstruction + 1).ctAlgorithmOperatorID IsNot Nothing AndAlso
                        PostfixInstructions(iInstruction + 1).ctAlgorithmOperatorID = AlgorithmOperator.Operator.Percentage,
                        .Operand / 100, .Operand))
                ElseIf .ctAlgorithmPlaceholderID IsNot Nothing Then
                    ' The evaluator is called once for every occurrence of a placeholder, and
                    ' it must be set before PerformCalculation runs.
                    theStack.Push(PlaceholderEvaluator(.ctAlgorithmPlaceholderID))
                ElseIf .ctAlgorithmOperatorID IsNot Nothing AndAlso
                       .ctAlgorithmOperatorID <> AlgorithmOperator.Operator.Percentage Then
                    'Execute an operator with the last two values on the stack
                    '  then push result of the operator onto the stack
                    Dim operand2 As Nullable(Of Decimal) = theStack.Pop()
                    Dim operand1 As Nullable(Of Decimal) = theStack.Pop()
                    ' If either operand is Nothing, the result is 0 rather than an error. One
                    ' unresolved value therefore zeroes its whole subexpression: Nothing + 5
                    ' gives 0, and (Nothing + 5) * 3 then gives 0 as well.
                    If operand1.HasValue And operand2.HasValue Then
                        theStack.Push(ExecuteOperator(.ctAlgorithmOperatorID, operand1, operand2))
                    Else 'Otherwise, push 0 because value could not be resolved
                        theStack.Push(0)
                    End If
                ElseIf .ctAlgorithmFunctionID IsNot Nothing Then
                    'Get the number of parameters for this function
                    '  remove that number of parameters from the stack
                    '  execute the function with those parameters
                    '  push the result of the function onto the stack
                    Dim paramCount As Byte = (From _Function In Configuration.Current.AlgorithmFunctions
                                              Where _Function.ID = .ctAlgorithmFunctionID
                                              Select _Function.ParameterCount).Single
                    'Build an array of needed parameters
                    Dim parameters As New Stack(Of Nullable(Of Decimal))(paramCount)
                    For iPostfixStack As Integer = 1 To paramCount
                        parameters.Push(theStack.Pop())
                        'Withdraw a needed parameter & add to function parameters
                    Next
                    theStack.Push(ExecuteFunction(.ctAlgorithmFunctionID, parameters.ToArray()))
                End If
            End With
        Next

        ' Anything other than exactly one remaining value throws ArgumentException, including
        ' the case of an empty instruction list.
        If theStack.Count <> 1 Then
            Throw New ArgumentException("Invalid formula")
        Else
            Return theStack.Pop()
        End If
    End Function

    ''' <summary>
    ''' Static method for executing an operator upon two operands.
    ''' </summary>
    ''' <param name="operator">ID of operator to execute</param>
    ''' <param name="operand1">First operand to apply to operator</param>
    ''' <param name="operand2">Second operand to apply to operator</param>
    ''' <returns>Calculated value</returns>
    ''' <remarks>Second operand is resultant from popping a
    ''' value off the top of the computation stack while first
    ''' is popped off after that.</remarks>
    Private Shared Function ExecuteOperator(ByVal [operator] As AlgorithmOperator.Operator,
                                            ByVal operand1 As Decimal, ByVal operand2 As Decimal) As Decimal
        Select Case [operator]
            Case lookup.AlgorithmOperator.Operator.Plus
                Return operand1 + operand2
            Case lookup.AlgorithmOperator.Operator.Minus
                Return operand1 - operand2
            Case lookup.AlgorithmOperator.Operator.Multiply
                Return operand1 * operand2
            Case lookup.AlgorithmOperator.Operator.Divide
                ' Decimal division by zero throws DivideByZeroException, and so does Mod by
                ' zero; this class does not catch either.
                Return operand1 / operand2
            Case lookup.AlgorithmOperator.Operator.Modulo
                Return operand1 Mod operand2
            Case Else
                ' Only operators left in the postfix list reach this method. Parentheses and
                ' commas are never emitted, and PerformCalculation handles Percentage before
                ' calling here.
                Throw New ArgumentException("Unable to evaluate operator: " & [operator].ToString())
        End Select
    End Function

    ''' <summary>
    ''' Static method for executing a function with a given
    ''' set of arguments.
    ''' </summary>
    ''' <param name="function">ID of function to utilize.</param>
    ''' <param name="arguments">List of nullable arguments to pass to function.</param>
    ''' <returns>Result of function executing with given argument values</returns>
    ''' <remarks><list type="bullet">
    ''' <item>Because of the stack-based nature of the formula evaluation, function arguments are
    ''' stored in an array.  Also, note that no parameter validation has occurred at this point.</item>
    ''' </list></remarks>
    Private Shared Function ExecuteFunction(ByVal [function] As AlgorithmFunction.Function,
                                            ByVal ParamArray arguments() As Nullable(Of Decimal)) As Decimal
        Select Case [function]
            Case lookup.AlgorithmFunction.Function.ROUND
                'Note:  VB.Net natively implements a bankers' rounding managed algorithm call.  SQL does not
                'Seek to use other managed code around rounding that would be consistent between languages,
                '  thus apply native SQL rounding via query in cases where rounding especially important
                If arguments.Length <> 2 Then
                    Throw New ArgumentException("Invalid number of arguments to ROUND: " & arguments.ToString())
                Else
                    ' Math.Round on Decimal rounds midpoints to even: ROUND(2.5, 0) is 2,
                    ' ROUND(3.5, 0) is 4 and ROUND(2.345, 2) is 2.34. Convert.ToInt32 also
                    ' rounds the digit count to even, so a count of 1.5 becomes 2. A digit
                    ' count outside 0 to 28 makes Math.Round throw
                    ' ArgumentOutOfRangeException.
                    Return Math.Round(arguments(0).GetValueOrDefault(), Convert.ToInt32(arguments(1).GetValueOrDefault()))
                End If
            Case lookup.AlgorithmFunction.Function.UPPER
                If arguments.Length <> 1 Then
                    Throw New ArgumentException("Invalid number of arguments to UPPPER: " & arguments.ToString())
                Else
                    ' Ceiling rounds toward positive infinity: UPPER(2.1) is 3 and UPPER(-2.5)
                    ' is -2.
                    Return Math.Ceiling(arguments(0).GetValueOrDefault())
                End If
            Case lookup.AlgorithmFunction.Function.LOWER
                If arguments.Length <> 1 Then
                    Throw New ArgumentException("Invalid number of arguments to LOWER: " & arguments.ToString())
                Else
                    ' Floor rounds toward negative infinity: LOWER(2.9) is 2 and LOWER(-2.5)
                    ' is -3.
                    Return Math.Floor(arguments(0).GetValueOrDefault())
                End If
            Case lookup.AlgorithmFunction.Function.MAX
                If arguments.Length <> 2 Then
                    Throw New ArgumentException("Invalid number of arguments to MAX: " & arguments.ToString())
                Else
                    Return Math.Max(arguments(0).GetValueOrDefault(), arguments(1).GetValueOrDefault())
                End If
            Case lookup.AlgorithmFunction.Function.MIN
                If arguments.Length <> 2 Then
                    Throw New ArgumentException("Invalid number of arguments to MIN: " & arguments.ToString())
                Else
                    Return Math.Min(arguments(0).GetValueOrDefault(), arguments(1).GetValueOrDefault())
                End If
            Case lookup.AlgorithmFunction.Function.COALESCE
                If arguments.Length <> 2 Then
                    Throw New ArgumentException("Invalid number of arguments to COALESCE: " & arguments.ToString())
                Else
                    ' Zero is treated the same as Nothing. COALESCE(0, 7) and
                    ' COALESCE(Nothing, 7) both return 7, while COALESCE(3, 7) returns 3.
                    Return If(arguments(0) IsNot Nothing AndAlso arguments(0) <> 0, arguments(0), arguments(1))
                End If
            Case Else
                Throw New ArgumentException("Unable to evaluate function " & [function].ToString())
        End Select
    End Function

#End Region
    
#Region "Algorithm Execution"
    ''' <summary>
    ''' Executes a budget algorithm according to specified inputs.
    ''' </summary>
    ''' <param name="algorithmID">Algorithm ID to execute</param>
    ''' <param name="fiscalYearID">Fiscal year ID to execute algorithm against.</param>
    ''' <param name="localAgencyID">Local agency ID to execute algorithm against.</param>
    ''' <returns>Result of algorithm execution</returns>
    ''' <remarks><list type="bullet">
    ''' <item>See: <seealso cref="M:Tormevo.Data_Services.DataServices.AlgorithmBudgetExecute"/></item>
    ''' </list></remarks>
    Public Shared Function BudgetExecute(ByVal algorithmID As Integer, ByVal fiscalYearID As Integer, ByVal localAgencyID As Integer) As Decimal
        Return DataServicesFactory.GetFinanceDataService().AlgorithmBudgetExecute(algorithmID,
                                                                                  fiscalYearID, localAgencyID)
    End Function

    ''' <summary>
    ''' Executes a caseload algorithm according to specified inputs.
    ''' </summary>
    ''' <param name="algorithmID">Algorithm ID to execute</param>
    ''' <param name="fiscalYearID">Fiscal year ID to execute algorithm against.</param>
    ''' <param name="localAgencyID">Local agency ID to execute algorithm against.</param>
    ''' <param name="clinicID">Clinic ID to execute algorithm against.</param>
    ''' <returns>Result of algorithm execution</returns>
    ''' <remarks><list type="bullet">
    ''' <item>See: <seealso cref="M:Tormevo.Data_Services.DataServices.AlgorithmCaseloadExecute"/></item>
    ''' </list></remarks>
    Public Shared Function CaseloadExecute(ByVal algorithmID As Integer, ByVal fiscalYearID As Integer, ByVal localAgencyID As Integer?, ByVal clinicID As Integer?) As Decimal
        Return DataServicesFactory.GetFinanceDataService().AlgorithmCaseloadExecute(algorithmID, fiscalYearID, localAgencyID, clinicID)
    End Function

#End Region
End Class
