''' <summary>
''' Keeps a current and a maximum page number, shows them as "current of max" text and hides the
''' previous or next control at either end. Both property setters rewrite the text and rerun
''' possiblyDisable, so the display stays in step whichever property is set first. goForwards and
''' goBackwards step through the currentPage setter and raise pageChange only when the page really
''' moved. Load puts the arrow images into two pictures and ignores any failure to read them.
''' </summary>
Public Class PageSelector
    Public Event pageChange(ByVal newPage As Integer)

    Private p_currentPage As Integer = 1
    Private p_maxPage As Integer = 1

    Public Property currentPage() As Integer
        Get
            Return Me.p_currentPage
        End Get
        Set(ByVal value As Integer)
            Me.p_currentPage = value
            Me.pageText.Text = Me.p_currentPage.ToString & " of " & Me.p_maxPage
            Me.possiblyDisable()
        End Set
    End Property

    Public Property maxPage() As Integer
        Get
            Return Me.p_maxPage
        End Get
        Set(ByVal value As Integer)
            Me.p_maxPage = value
            Me.pageText.Text = Me.p_currentPage.ToString & " of " & Me.p_maxPage
            Me.possiblyDisable()
        End Set
    End Property

    Public Sub possiblyDisable()
        If (Me.p_currentPage = 1) Then
            Me.pagePrevious.Visible = False
        Else
            Me.pagePrevious.Visible = True
        End If

        If (Me.p_currentPage = Me.p_maxPage) Then
            Me.pageNext.Visible = False
        Else
            Me.pageNext.Visible = True
        End If
    End Sub

    Public Sub goForwards() Handles pageNext.Click
        Dim oldPage = Me.p_currentPage

        ' On page 3 of 3, Min(3, 4) gives 3, so the page stays put and no pageChange is raised.
        Me.currentPage = Math.Min(Me.p_maxPage, Me.p_currentPage + 1)

        If Not (oldPage = Me.p_currentPage) Then
            RaiseEvent pageChange(Me.p_currentPage)
        End If
    End Sub

    Public Sub goBackwards() Handles pagePrevious.Click
        Dim oldPage = Me.p_currentPage

        ' Max keeps page 1 as the floor, so on page 1 nothing is raised.
        Me.currentPage = Math.Max(1, Me.p_currentPage - 1)

        If Not (oldPage = Me.p_currentPage) Then
            RaiseEvent pageChange(Me.p_currentPage)
        End If
    End Sub

    Public Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            'load the little arrows
            prevPicture.Image = Image.FromFile(System.IO.Path.Combine(System.IO.Path.Combine(mdlCommon.GetAppPath(), "images"), "pagePreviousDis_normal.png"))
            nextPicture.Image = Image.FromFile(System.IO.Path.Combine(System.IO.Path.Combine(mdlCommon.GetAppPath(), "images"), "pageNextDis_normal.png"))
        Catch ex As Exception

        End Try
    End Sub
End Class
