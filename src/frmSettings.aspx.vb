''' <summary>
''' On the first request only, fills treeProjects with twelve entries, each pairing a caption with
''' its settings .aspx page and the same "settings" and "rgnSettings" arguments, then points the
''' tree's node links at the "rgnSettings" target.
''' </summary>
Public Class frmSettings
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Postbacks leave the tree as it is, so the entries are only added on the initial request.
        If IsPostBack Then Return

        ' Adding another settings page takes one more call here, with its caption and .aspx file
        ' and the same two trailing arguments.
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "Project Status", "settings", "frmProjectStatus.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "Project Stage", "settings", "frmProjectStage.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "Project Category", "settings", "frmProjectCategory.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "Approval Status", "settings", "frmApprovalStatus.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "Decision Type", "settings", "frmDecisionType.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "Document Status", "settings", "frmDocumentStatus.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "Document Type", "settings", "frmDocumentType.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "RIC Priority", "settings", "frmRICPriority.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "RIC Impact", "settings", "frmRICImpact.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "RIC Category", "settings", "frmRICCategory.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "RIC Probability", "settings", "frmRICProbability.aspx", "rgnSettings")
        Call Kimmo.clsFineUI.TreeView.AddItem(treeProjects, "RIC Status", "settings", "frmRICStatus.aspx", "rgnSettings")

        ' Runs after every AddItem call so that all the nodes added above are in
        ' treeProjects.Nodes when the target is set.
        treeProjects.LinkTarget(treeProjects.Nodes, "rgnSettings")

    End Sub

End Class
