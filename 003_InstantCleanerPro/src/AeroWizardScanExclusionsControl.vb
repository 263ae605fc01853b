''' <summary>
''' Lists the scan exclusions with a trailing "+ New" row used to add items. Selecting a row loads
''' it into the editors below, and Apply writes them back.
''' </summary>
Friend Class AeroWizardScanExclusionsControl

    '##########################################################################################
    '###  VARIABLES

    Private m_lviNew As ListViewItem = Nothing

    '####################################################################################################
    '### Constructor

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub 'New

#Region " Control Controls "

    '####################################################################################################
    '### Load the exclusions into the ListView

    Public Sub LoadExclusions()

        ' Clear the listview
        lvExclusions.Items.Clear()

        Dim etCategory As Scanner.ExclusionType
        Dim eiCurrent As Scanner.ExclusionInfo
        Dim lviCurrent As ListViewItem

        ' Add the exclusions
        For Each eiCurrent In Scanner.ExclusionInfo.GetExclusionInformation

            lviCurrent = New ListViewItem
            etCategory = eiCurrent.Category

            ' Set the category
            Dim strCategory As String = String.Empty
            Select Case etCategory

                Case Scanner.ExclusionType.File
                    strCategory = rbFile.Text

                Case Scanner.ExclusionType.Reg
                    strCategory = rbReg.Text

                Case Scanner.ExclusionType.Cookie
                    strCategory = rbCookie.Text

                Case Scanner.ExclusionType.Web
                    strCategory = rbWeb.Text

                Case Scanner.ExclusionType.Other
                    strCategory = rbOther.Text

            End Select
            ' Strip the mnemonic ampersand, so "&File or folder" shows as "File or folder".
            strCategory = strCategory.Replace("&", "")
            lviCurrent.Text = strCategory

            ' Set the condition
            lviCurrent.SubItems.Add(cmbCondition.Items(eiCurrent.Condition))

            ' Set the condition value
            lviCurrent.SubItems.Add(eiCurrent.ConditionValue)

            ' Set the category
            lviCurrent.Tag = etCategory

            ' Add it to the listview
            lvExclusions.Items.Add(lviCurrent)

        Next

        ' Add a "New"
        m_lviNew = lvExclusions.Items.Add("+ New")

        ' Select the first element
        lvExclusions.Items(0).Selected = True
        ' Items(0) always exists because "+ New" was just added, even when there are no
        ' exclusions.
        lvExclusions.Items(0).EnsureVisible()

    End Sub 'LoadExclusions

    '####################################################################################################
    '### Save the exclusions from the ListView into memory

    Public Sub SaveExclusions()

        ' Save the exclusions
        Dim eiExclusions(lvExclusions.Items.Count - 2) As Scanner.ExclusionInfo
        Dim intOffset As Integer = 0

        Dim intLoop As Integer
        For intLoop = 0 To lvExclusions.Items.Count - 1

            ' Get the current one
            Dim lviCurrent As ListViewItem
            lviCurrent = lvExclusions.Items(intLoop + intOffset)

            ' IF we reached New
            If lviCurrent Is m_lviNew Then

                ' Increment the offset
                intOffset += 1

            Else

                ' Save the exclusion
                eiExclusions(intLoop - intOffset) = New Scanner.ExclusionInfo
                ' Tag holds the ExclusionType set at load or apply, not the display text.
                eiExclusions(intLoop - intOffset).Category = CType(lviCurrent.Tag, Scanner.ExclusionType)
                ' The condition is stored as its index in cmbCondition, matched by display text:
                ' "all" is 0 and "if contains" is 1. LoadExclusions maps the index back, so the
                ' combo items and their order must not change.
                eiExclusions(intLoop - intOffset).Condition = cmbCondition.Items.IndexOf(lviCurrent.SubItems(1).Text)
                eiExclusions(intLoop - intOffset).ConditionValue = lviCurrent.SubItems(2).Text

            End If 'If lviCurrent Is m_lviNew

        Next 'For intLoop = 0 To lvExclusions.Items.Count
        ' With only "+ New" in the list, the array bound is -1 and an empty array is saved.
        Scanner.ExclusionInfo.SetExclusionInformation(eiExclusions)

    End Sub 'SaveExclusions

#End Region 'Control Controls

#Region " Class Functions "

    '####################################################################################################
    '### Update the choices for the current item

    Private Sub SetValues(ByVal lvi As ListViewItem)

        ' Set the default values
        Dim rbCategory As RadioButton = Nothing
        ' New rows and cleared selections default to "if contains". The radio buttons keep their
        ' last state because rbCategory stays Nothing.
        Dim strCondition As String = "if contains"
        Dim strData As String = String.Empty

        ' The user requested an existing value to be selected
        If Not (lvi Is m_lviNew) AndAlso Not (lvi Is Nothing) Then

            ' Set the category
            Select Case CType(lvi.Tag, Scanner.ExclusionType)

                Case Scanner.ExclusionType.File
                    rbCategory = rbFile

                Case Scanner.ExclusionType.Reg
                    rbCategory = rbReg

                Case Scanner.ExclusionType.Cookie
                    rbCategory = rbCookie

                Case Scanner.ExclusionType.Web
                    rbCategory = rbWeb

                Case Scanner.ExclusionType.Other
                    rbCategory = rbOther

            End Select

            ' Set the condition
            strCondition = lvi.SubItems(1).Text

            ' Set the value
            strData = lvi.SubItems(2).Text

        End If 'If Not (lvi Is m_lviNew) AndAlso Not (lvi Is Nothing)

        ' Set the default values
        If Not (rbCategory Is Nothing) Then rbCategory.Checked = True
        ' Setting SelectedItem raises SelectedIndexChanged, which shows or hides tbCondition.
        cmbCondition.SelectedItem = strCondition
        tbCondition.Text = strData

    End Sub 'SetValues

    '####################################################################################################
    '### Return the number of selected items (excluding the new one)

    Private Function GetActualItemCount() As Integer

        ' Get the actual selected items count
        GetActualItemCount = lvExclusions.SelectedItems.Count
        For Each lvCurrent As ListViewItem In lvExclusions.SelectedItems
            ' "+ New" can be selected but is not a real exclusion.
            If lvCurrent Is m_lviNew Then GetActualItemCount -= 1
        Next

    End Function 'GetActualItemCount

#End Region 'Class Functions

#Region " Event Handlers "

    '####################################################################################################
    '### The selection in the list has updated, check to see if we should update the
    '### other controls, and then set the delete enable status

    Private Sub OnListViewSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvExclusions.SelectedIndexChanged

        ' Get the counter
        Dim intCounter As Integer = lvExclusions.SelectedItems.Count
        Dim intActual As Integer = GetActualItemCount()

        ' Set the button status
        btnDelete.Enabled = intActual > 0

        ' Disable the type selection if there is more than one selected
        lblType.Enabled = intCounter <= 1
        ' The editors stay enabled with nothing selected, so Apply then adds a new item.
        rbCookie.Enabled = lblType.Enabled
        rbFile.Enabled = lblType.Enabled
        rbOther.Enabled = lblType.Enabled
        rbReg.Enabled = lblType.Enabled
        rbWeb.Enabled = lblType.Enabled
        lblExclude.Enabled = lblType.Enabled
        cmbCondition.Enabled = lblType.Enabled
        tbCondition.Enabled = lblType.Enabled
        btnApply.Enabled = lblType.Enabled

        ' If enabled and there is one selected, set the values
        If lblType.Enabled AndAlso intCounter > 0 Then

            ' Update with the item info
            SetValues(lvExclusions.SelectedItems(0))

        Else

            ' Reset the choices
            SetValues(Nothing)

        End If 'If lblType.Enabled AndAlso intCounter > 0

    End Sub 'OnListViewSelectedIndexChanged

    '####################################################################################################
    '### The combobox index has been changed, set the visual state of the TextBox

    Private Sub OnConditionSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbCondition.SelectedIndexChanged

        ' Index 0 ("all") needs no text. -1 (no selection) also hides the box.
        tbCondition.Visible = cmbCondition.SelectedIndex > 0

    End Sub 'OnConditionSelectedIndexChanged

    '####################################################################################################
    '### Apply the changes to the listview

    Private Sub OnApplyClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click

        Dim itmType As Scanner.ExclusionType
        Dim blnNew As Boolean = False
        Dim lviCurrent As ListViewItem = Nothing

        ' Get the current item (or create a new one)
        If lvExclusions.SelectedItems.Count = 1 Then lviCurrent = lvExclusions.SelectedItems(0)
        ' Editing "+ New", or having no single selection, creates a new item instead of changing
        ' one.
        If lviCurrent Is m_lviNew OrElse lviCurrent Is Nothing Then

            ' Create a new item and add it
            lviCurrent = New ListViewItem

            ' Add 2 more columns
            lviCurrent.SubItems.Add(String.Empty)
            ' Condition and value go in SubItems(1) and (2), which must exist before they are set
            ' below.
            lviCurrent.SubItems.Add(String.Empty)

            ' Set the action to NEW
            blnNew = True

        End If 'If lviCurrent Is m_lviNew OrElse lviCurrent Is Nothing

        ' Set the type
        itmType = Scanner.ExclusionType.File
        Dim strType As String = String.Empty

        ' If no radio button is checked, the type stays File.
        If rbFile.Checked Then

            itmType = Scanner.ExclusionType.File

        ElseIf rbReg.Checked Then

            itmType = Scanner.ExclusionType.Reg

        ElseIf rbCookie.Checked Then

            itmType = Scanner.ExclusionType.Cookie

        ElseIf rbWeb.Checked Then

            itmType = Scanner.ExclusionType.Web

        ElseIf rbOther.Checked Then

            itmType = Scanner.ExclusionType.Other

        End If 'If rbFile.Checked

        ' Set the category
        Select Case itmType

            Case Scanner.ExclusionType.File
                strType = rbFile.Text

            Case Scanner.ExclusionType.Reg
                strType = rbReg.Text

            Case Scanner.ExclusionType.Cookie
                strType = rbCookie.Text

            Case Scanner.ExclusionType.Web
                strType = rbWeb.Text

            Case Scanner.ExclusionType.Other
                strType = rbOther.Text

        End Select
        ' Strip the mnemonic ampersand so the text matches the category names written by
        ' LoadExclusions.
        strType = strType.Replace("&", "")
        lviCurrent.Text = strType

        ' Set the condition
        lviCurrent.SubItems(1).Text = CType(cmbCondition.SelectedItem, String)

        ' Set the value
        If tbCondition.Visible Then

            lviCurrent.SubItems(2).Text = tbCondition.Text

        Else

            ' An "all" exclusion keeps no condition text, even if some was typed earlier.
            lviCurrent.SubItems(2).Text = String.Empty

        End If 'If tbCondition.Visible

        ' Set the tag
        lviCurrent.Tag = itmType

        ' IF it's new
        If blnNew Then

            ' Inserting at the index of "+ New" keeps it the last row, so SaveExclusions reaches
            ' it only on its final pass.
            lvExclusions.Items.Insert(m_lviNew.Index, lviCurrent)

        End If 'If blnNew

        ' Make it visible
        lviCurrent.EnsureVisible()

        ' Reset the small stuff
        tbCondition.Text = String.Empty
        ' Cleared so the next entry starts empty.
        tbCondition.Focus()

    End Sub 'OnApplyClicked

    '####################################################################################################
    '### Remove the selected item

    Private Sub OnDeleteClicked(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click

        ' Delete the selected object
        Dim intLoop As Integer
        ' Count down so that removing an item never shifts the selected items still to visit. "+
        ' New" is always the last row, so it is last in SelectedItems and falls outside this count
        ' when selected.
        For intLoop = GetActualItemCount() To 1 Step -1
            Dim lviCurrent As ListViewItem
            lviCurrent = lvExclusions.SelectedItems(intLoop - 1)

            ' This guard keeps the "+ New" row from ever being removed, even if the count above
            ' included it.
            If Not (lviCurrent Is m_lviNew) Then lvExclusions.Items.Remove(lviCurrent)
        Next 'For intLoop = GetActualItemCount() To 1 Step -1

    End Sub 'OnDeleteClicked

#End Region 'Event Handlers

End Class 'AeroWizardScanExclusionsControl
