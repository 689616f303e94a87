' Edits a vertical stack of QueryBox rule rows inside pnlRules, loading the saved automate rules
' into them and writing them back to the project settings. Rows are named from the "Rule" prefix
' plus a running counter and stacked by Top. Adding a row below another pushes the later rows
' down, and removing one pulls them up. Each row raises AddRule and RemoveRule events that are
' handled here.
Imports ProjectSettings.Settings

Public Class Automate
    ''' <summary>
    ''' Only ever increases, so row names stay unique and names of removed rows are never reused.
    ''' </summary>
    Dim curNum As Integer = 0
    Const topRule As Integer = 12
    Const leftRule As Integer = 12

    Private Const RulePrefix As String = "Rule"

    Private Sub ShiftDown(ByVal top As Integer)
        Dim i As Integer
        Dim ct As Control
        For i = 0 To pnlRules.Controls.Count - 1
            ct = pnlRules.Controls(i)
            ' Moves every rule row whose top is at or below the given top down by its own height,
            ' opening a gap for a new row.
            If ct.Name.StartsWith(RulePrefix) AndAlso ct.Top >= top Then
                ct.Top = ct.Top + ct.Height
            End If
        Next
    End Sub

    Private Sub AddBottomRule()
        Dim ruleNum As Integer = 0
        ' Probes Rule0, Rule1 and so on until a name is missing, then steps back one. For example,
        ' with Rule0 and Rule1 present the loop stops at 2, so the new row goes under Rule1.
        Do Until pnlRules.Controls.IndexOfKey(RulePrefix & ruleNum.ToString) = -1
            ruleNum += 1
        Loop
        ruleNum -= 1
        Dim ctr As QueryBox = pnlRules.Controls(RulePrefix & ruleNum.ToString)

        AddRule(ctr)
    End Sub

    Private Sub AddRule(ByVal sender As QueryBox)
        Dim qBox As New QueryBox

        qBox.Name = RulePrefix & curNum.ToString
        qBox.Left = leftRule
        qBox.Visible = True

        If sender Is Nothing Then 'first control
            qBox.Top = topRule
        Else
            qBox.Top = sender.Top + sender.Height
            ' Runs before the new box joins the panel, so only the existing rows are pushed down.
            ShiftDown(qBox.Top)
        End If

        curNum += 1

        pnlRules.Controls.Add(qBox)
        AddHandler qBox.RemoveRule, AddressOf removeRule
        AddHandler qBox.AddRule, AddressOf AddRule

    End Sub

    Private Sub removeRule(ByVal sender As QueryBox)
        'shift all the controls up if they're below the current one
        Dim i As Integer
        Dim senderTop As Integer = sender.Top
        Dim shifted As Boolean = False
        ' The top is read before Dispose, which also takes the box out of the panel's Controls.
        sender.Dispose()

        For i = 0 To pnlRules.Controls.Count - 1
            Dim ctr As Control
            ctr = pnlRules.Controls(i)
            If ctr.Name.StartsWith(RulePrefix) AndAlso ctr.Top > senderTop Then
                ctr.Top -= ctr.Height
            End If
            ' Set on every pass, so it stays False only when the panel is empty, and then a fresh
            ' first row is added.
            shifted = True
        Next

        If Not shifted Then
            AddRule(Nothing)
        End If
    End Sub

    Private Sub Automate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = mdlPublic.getAppIcon
        AddRule(Nothing)

        'Load existing settings
        Dim rules As Collection
        rules = ProjectSettings.Settings.automateRules

        If Not rules Is Nothing AndAlso rules.Count > 0 Then
            'add all the necessary extra boxes
            Dim j As Integer
            For j = 1 To rules.Count
                ' Rule0 already exists, so this adds one row per saved rule below the bottom row.
                AddBottomRule()
            Next

            'add all the rules back in
            j = 0
            For Each rule As automateRule In rules
                ' j advances only for rules that have an action, so rows fill from Rule0 in order.
                Dim ctr As QueryBox = pnlRules.Controls(RulePrefix & j.ToString)

                If rule.action Is Nothing Then
                    Continue For
                Else
                    ctr.LoadFromRule(rule)

                    j += 1
                End If
            Next
        End If

    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Dim rules As New Collection
        Dim c As QueryBox
        Dim i As Integer

        For i = 0 To pnlRules.Controls.Count - 1
            c = CType(pnlRules.Controls(i), QueryBox)
            If c.Name.StartsWith(RulePrefix) Then
                Dim s As automateRule
                s = c.saveToRule
                ' Rows whose saveToRule result lacks saveMe are dropped.
                If s.saveMe Then
                    rules.Add(s)
                End If
            End If
        Next

        ProjectSettings.Settings.automateRules = rules
        ProjectSettings.Settings.applyChanges()
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnRunAutomates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRunAutomates.Click
        ' Runs the automates without applying the current edits.
        mdlAutomate.RunAutomates()
    End Sub
End Class
