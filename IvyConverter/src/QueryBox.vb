''' <summary>
''' One automate rule row of the Automate dialog: download [howMany] [howManyString] videos of [plugin] from [action]
''' ("Use Search" with [search], or one of the plugin's top tabs), with + and - buttons to add and remove rows.
''' </summary>
Public Class QueryBox
    Inherits UserControl

    ''' <summary>
    ''' Both events carry the row itself, so the dialog knows which row's button was clicked.
    ''' </summary>
    Public Event RemoveRule(ByVal sender As QueryBox)
    Public Event AddRule(ByVal sender As QueryBox)

    Private Const UseSearch As String = "Use Search"
    ''' <summary>
    ''' Ranges from 0 to 100; LoadFromRule clamps stored values into this range.
    ''' </summary>
    Private ReadOnly nudHowMany As New NumericUpDown With {.Minimum = 0, .Maximum = 100, .Width = 45}
    Private ReadOnly cboHowManyString As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 80}
    Private ReadOnly cboPlugin As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 100}
    Private ReadOnly cboAction As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 110}
    Private ReadOnly txtSearch As New TextBox With {.Width = 110}
    Private ReadOnly btnAdd As New Button With {.Text = "+", .Width = 24}
    Private ReadOnly btnRemove As New Button With {.Text = "-", .Width = 24}
    ''' <summary>
    ''' Plugin internal names, index for index with cboPlugin's items, which show the nice names.
    ''' </summary>
    Private ReadOnly pluginNames As New List(Of String)
    ''' <summary>The ids of the chosen plugin's top tabs, in the order of cboAction after "Use Search".</summary>
    Private ReadOnly tabIds As New List(Of String)

    Public Sub New()
        Size = New Size(600, 28)
        cboHowManyString.Items.AddRange(New Object() {"newest", "top"})
        cboHowManyString.SelectedIndex = 0
        Dim x As Integer = 0
        For Each c As Control In New Control() {New Label With {.Text = "Download", .AutoSize = True}, nudHowMany, cboHowManyString, cboPlugin, cboAction, txtSearch, btnAdd, btnRemove}
            c.Location = New Point(x, 3)
            Controls.Add(c)
            ' The label gets a fixed 60 px and every other control its width plus 4, so the label
            ' sits at 0, the number box at 60, the first combo at 109 and the plugin combo at 193.
            x += If(TypeOf c Is Label, 60, c.Width + 4)
        Next
        ' If listing plugins fails, the row keeps an empty plugin list and only "Use Search".
        Try
            For Each plugin As String In PluginBase.PluginBase.getVisiblePluginList(False)
                pluginNames.Add(plugin)
                cboPlugin.Items.Add(PluginBase.PluginBase.getPluginNiceName(plugin))
            Next
        Catch ex As Exception
            Log("QueryBox plugins : " & ex.Message)
        End Try
        AddHandler cboPlugin.SelectedIndexChanged, AddressOf PluginChanged
        ' The search box is enabled only while "Use Search" (index 0) is chosen.
        AddHandler cboAction.SelectedIndexChanged, Sub() txtSearch.Enabled = (cboAction.SelectedIndex = 0)
        AddHandler btnAdd.Click, Sub() RaiseEvent AddRule(Me)
        AddHandler btnRemove.Click, Sub() RaiseEvent RemoveRule(Me)
        ' With no plugin chosen yet, the actions hold only "Use Search".
        PluginChanged(Nothing, Nothing)
    End Sub

    ''' <summary>Fills the actions with "Use Search" and the chosen plugin's top tabs.</summary>
    Private Sub PluginChanged(ByVal sender As Object, ByVal e As EventArgs)
        cboAction.Items.Clear()
        tabIds.Clear()
        cboAction.Items.Add(UseSearch)
        If cboPlugin.SelectedIndex >= 0 Then
            Try
                ' Names go to the combo and ids to tabIds in the same order, keeping cboAction
                ' index i+1 paired with tabIds(i).
                For Each tab As PluginBase.PluginBase.topTabs In PluginBase.PluginBase.getPlugin(pluginNames(cboPlugin.SelectedIndex)).getOptions()
                    cboAction.Items.Add(tab.name)
                    tabIds.Add(tab.id)
                Next
            Catch ex As Exception
                Log("QueryBox tabs : " & ex.Message)
            End Try
        End If
        ' Selecting index 0 also fires the action handler, which enables the search box again.
        cboAction.SelectedIndex = 0
    End Sub

    Public Sub LoadFromRule(ByVal rule As ProjectSettings.Settings.automateRule)
        ' Setting the plugin first raises PluginChanged, which refills tabIds, and the action
        ' lookup below depends on that. A plugin not in the list gives -1 and no selection.
        cboPlugin.SelectedIndex = pluginNames.IndexOf(rule.plugin)
        If rule.action = UseSearch Then
            cboAction.SelectedIndex = 0
        ElseIf tabIds.Contains(rule.action) Then
            ' The +1 skips "Use Search"; an unknown action leaves the "Use Search" that
            ' PluginChanged selected.
            cboAction.SelectedIndex = tabIds.IndexOf(rule.action) + 1
        End If
        ' A stored 250 becomes 100, and -3 becomes 0.
        nudHowMany.Value = Math.Max(nudHowMany.Minimum, Math.Min(nudHowMany.Maximum, rule.howMany))
        If cboHowManyString.Items.Contains(rule.howManyString) Then cboHowManyString.SelectedItem = rule.howManyString
        txtSearch.Text = rule.search
    End Sub

    ''' <summary>saveMe is set only for a filled-in row: a plugin, a number, and a search text when it searches.</summary>
    Public Function saveToRule() As ProjectSettings.Settings.automateRule
        Dim rule As New ProjectSettings.Settings.automateRule
        rule.howMany = CInt(nudHowMany.Value)
        rule.howManyString = CStr(cboHowManyString.SelectedItem)
        If cboPlugin.SelectedIndex >= 0 Then rule.plugin = pluginNames(cboPlugin.SelectedIndex)
        ' This is the reverse of LoadFromRule: index 3 gives tabIds(2), and index 0 gives "Use
        ' Search".
        If cboAction.SelectedIndex > 0 Then rule.action = tabIds(cboAction.SelectedIndex - 1) Else rule.action = UseSearch
        rule.search = If(rule.action = UseSearch, txtSearch.Text.Trim, "")
        ' For example, a chosen plugin with 5 videos, "Use Search" and a blank search gives saveMe
        ' False.
        rule.saveMe = rule.plugin <> "" AndAlso rule.howMany > 0 AndAlso (rule.action <> UseSearch OrElse rule.search <> "")
        Return rule
    End Function
End Class
