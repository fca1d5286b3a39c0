Imports System.Text.RegularExpressions
Imports Xunit

Public Class GroupsUsersTests
    Inherits SiteTests

    Public Sub New(ByVal site As SiteFixture)
        MyBase.New(site)
    End Sub

    ' Saves a new group with the given permission tree paths checked; returns its ID.
    Private Shared Function SaveGroup(ByVal b As Browser, ByVal name As String, ByVal checks As String) As String
        ' The checked tree paths are posted as one comma-separated list in the _chk field.
        b.Post(P & "buttSave", P & "txtBID", "-1", P & "txtBGroupName", name, P & "treePermissions", "1", P & "treePermissions_chk", checks)
        ' After the save the browser lands on the edit address, and the new ID is read from its
        ' id= parameter.
        Return Regex.Match(b.Address, "id=(\d+)").Groups(1).Value
    End Function

    <Fact>
    Public Sub Group_permissions_are_saved_read_back_and_filter_the_ribbon()
        Dim b = Open("frmGroups.aspx?action=new")
        ' Tools > Reports and Users > Groups.
        SaveGroup(b, "readers", "0_2_1,1_3_0")
        Assert.Contains("action=edit", b.Address)
        ' Paths are read back from the rendered tree in page order, which must match the order
        ' saved.
        Dim checks = Regex.Matches(b.Html, "value=""([0-9_]+)"" checked").Cast(Of Match).Select(Function(m) m.Groups(1).Value)
        Assert.Equal({"0_2_1", "1_3_0"}, checks)

        ' The ribbon shows only items the group may use. The closing quote in
        ' "OfficeRibbon1_users""" keeps "usergroups" from matching "users".
        b.Get(Site.Url("frmGroups.aspx?action=report"))
        Assert.Contains("OfficeRibbon1_usergroups", b.Html)
        Assert.Contains("OfficeRibbon1_reports", b.Html)
        Assert.DoesNotContain("OfficeRibbon1_users""", b.Html)
        Assert.DoesNotContain("OfficeRibbon1_filemanager", b.Html)
    End Sub

    <Fact>
    Public Sub Group_edit_without_a_selected_row_asks_for_one()
        Dim b = Open("frmGroups.aspx?action=report")
        b.Post(P & "buttEdit")
        Assert.Contains("You have to select at least 1 record to edit first", b.Html)
    End Sub

    <Fact>
    Public Sub User_is_saved_with_the_id_of_its_group()
        Dim b = Open("frmGroups.aspx?action=new")
        ' An empty check list saves a group that has no permissions.
        Dim groupId = SaveGroup(b, "staff", "")
        b.Get(Site.Url("frmUsers.aspx?action=new"))
        ' The group was saved as "staff"; the combo offers it title-cased.
        b.Post(P & "buttSave", P & "txtBID", "-1", P & "txtBUserName", "JSmith", P & "txtBFirstName", "john", P & "txtBLastName", "smith",
               P & "cboGroupName", "Staff", P & "chkActive", "1", P & "chkActive_cb", "on")
        Assert.Contains("action=edit", b.Address)
        ' The user's hidden group ID must equal the ID the group got when it was saved.
        Assert.Matches("name=""" & Regex.Escape(P) & "txtBGroupID""[^>]*value=""" & groupId & """", b.Html)
        ' The user name comes back lower-cased (jsmith), while first and last names are
        ' title-cased and joined.
        Assert.Matches("<td[^>]*>jsmith</td><td[^>]*>John Smith</td><td[^>]*>Staff</td>", b.Html)
    End Sub

End Class
