Namespace Scanner
   ''' <summary>
   ''' One found trace. Subclasses set the properties in their constructor and end it with
   ''' LogFound; BasicItemList.Add marks the item Excluded when Matches finds a saved exclusion.
   ''' </summary>
   Public MustInherit Class BasicItem
      Protected Property OriginalString As String
      Public Property Information As String
      Public Property Details As String
      Public Property Category As ItemCategory
      Public Property CategoryIcon As ItemCategoryIcon
      Public Property Size As Long
      Public Property Excluded As Boolean

      Public MustOverride Function MatchesCategory(ByVal exclusionCategory As ExclusionType) As Boolean

      ''' <summary>
      ''' True if one of the exclusions (an enumerator over ExclusionInfo) keeps this item.
      ''' </summary>
      Public MustOverride Function Matches(ByVal exclusions As IEnumerator) As Boolean

      Protected MustOverride Function DeleteInternal() As Boolean

      Public Sub Delete()
         If Not Excluded Then DeleteInternal()
      End Sub

      ''' <summary>
      ''' Logs the find when Settings.LoggingMethod is 2 (detailed).
      ''' </summary>
      Protected Sub LogFound()
         If Settings.LoggingMethod = 2 Then Logger.AppendLine("Found: {0} ({1})", Information, Details)
      End Sub

      ''' <summary>
      ''' Walks the enumerator up to the first exclusion whose category MatchesCategory accepts and
      ''' whose condition holds: 0 (all), or 1 with ConditionValue in Information or Details,
      ''' ignoring case. It stops after a match, else runs to the end.
      ''' </summary>
      Protected Function MatchesInternal(ByVal exclusions As IEnumerator) As Boolean
         Do While exclusions.MoveNext()
            Dim excl As ExclusionInfo = DirectCast(exclusions.Current, ExclusionInfo)
            If MatchesCategory(excl.Category) Then
               If excl.Condition = 0 OrElse InStr(Information, excl.ConditionValue, CompareMethod.Text) > 0 _
                  OrElse InStr(Details, excl.ConditionValue, CompareMethod.Text) > 0 Then
                  Return True
               End If
            End If
         Loop
         Return False
      End Function
   End Class
End Namespace
