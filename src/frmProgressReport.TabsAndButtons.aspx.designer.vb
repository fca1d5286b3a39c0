Partial Public Class frmProgressReport
    Inherits System.Web.UI.Page

    '''<summary>
    '''rgnRecommendations control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rgnRecommendations As Global.FineUI.RegionPanel

    '''<summary>
    '''Region6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region6 As Global.FineUI.Region

    '''<summary>
    '''treeRecommendations control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treeRecommendations As Global.FineUI.Tree

    '''<summary>
    '''Region7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region7 As Global.FineUI.Region

    '''<summary>
    '''tblRecommendations control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblRecommendations As Global.FineUI.Toolbar

    '''<summary>
    '''frmRecommendations control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmRecommendations As Global.FineUI.Form

    '''<summary>
    '''txtRecommendationID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRecommendationID As Global.FineUI.TextBox

    '''<summary>
    '''dpkRecommendationReportingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkRecommendationReportingDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtRecommendationTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRecommendationTitle As Global.FineUI.TextBox

    '''<summary>
    '''txtRecommendation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRecommendation As Global.FineUI.TextArea

    '''<summary>
    '''txtRecommendedBy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtRecommendedBy As Global.FineUI.TextBox

    '''<summary>
    '''dpkDateRecommended control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkDateRecommended As Global.FineUI.DatePicker

    '''<summary>
    '''tbPhotos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbPhotos As Global.FineUI.Tab

    '''<summary>
    '''rgnPhotos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rgnPhotos As Global.FineUI.RegionPanel

    '''<summary>
    '''Region2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region2 As Global.FineUI.Region

    '''<summary>
    '''treePhotographs control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treePhotographs As Global.FineUI.Tree

    '''<summary>
    '''Region3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region3 As Global.FineUI.Region

    '''<summary>
    '''tblPhotos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblPhotos As Global.FineUI.Toolbar

    '''<summary>
    '''frmPhotos control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmPhotos As Global.FineUI.Form

    '''<summary>
    '''txtPhotoID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPhotoID As Global.FineUI.TextBox

    '''<summary>
    '''dkpPhotoReportingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dkpPhotoReportingDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtPhotoTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPhotoTitle As Global.FineUI.TextBox

    '''<summary>
    '''txtPhotoNotes control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPhotoNotes As Global.FineUI.TextArea

    '''<summary>
    '''dpkPhotoDateTaken control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkPhotoDateTaken As Global.FineUI.DatePicker

    '''<summary>
    '''chkPhotoIsCurrent control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkPhotoIsCurrent As Global.FineUI.CheckBox

    '''<summary>
    '''txtPhotoLatitude control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPhotoLatitude As Global.FineUI.TextBox

    '''<summary>
    '''txtPhotoLongitude control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPhotoLongitude As Global.FineUI.TextBox

    '''<summary>
    '''filePhotoUFileName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents filePhotoUFileName As Global.FineUI.FileUpload

    '''<summary>
    '''txtPhotoURL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtPhotoURL As Global.FineUI.TextBox

    '''<summary>
    '''tbObjectives control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbObjectives As Global.FineUI.Tab

    '''<summary>
    '''rgnObjectives control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rgnObjectives As Global.FineUI.RegionPanel

    '''<summary>
    '''Region4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region4 As Global.FineUI.Region

    '''<summary>
    '''treeObjectives control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents treeObjectives As Global.FineUI.Tree

    '''<summary>
    '''Region5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Region5 As Global.FineUI.Region

    '''<summary>
    '''tblObjectives control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblObjectives As Global.FineUI.Toolbar

    '''<summary>
    '''frmObjectives control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmObjectives As Global.FineUI.Form

    '''<summary>
    '''txtObjectiveID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtObjectiveID As Global.FineUI.TextBox

    '''<summary>
    '''dpkObjectiveReportingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkObjectiveReportingDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtObjectiveTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtObjectiveTitle As Global.FineUI.TextBox

    '''<summary>
    '''txtObjectiveDescription control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtObjectiveDescription As Global.FineUI.TextArea

    '''<summary>
    '''txtObjectiveWBS control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtObjectiveWBS As Global.FineUI.TextBox

    '''<summary>
    '''dpkObjectiveDueDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dpkObjectiveDueDate As Global.FineUI.DatePicker

    '''<summary>
    '''txtObjectiveResponsibility control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtObjectiveResponsibility As Global.FineUI.TextBox

    '''<summary>
    '''btESNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btESNew As Global.FineUI.Button

    '''<summary>
    '''btESSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btESSave As Global.FineUI.Button

    '''<summary>
    '''btESClone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btESClone As Global.FineUI.Button

    '''<summary>
    '''btESDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btESDelete As Global.FineUI.Button

    '''<summary>
    '''btESRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btESRefresh As Global.FineUI.Button

    '''<summary>
    '''btPINew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPINew As Global.FineUI.Button

    '''<summary>
    '''btPISave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPISave As Global.FineUI.Button

    '''<summary>
    '''btPiClone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPiClone As Global.FineUI.Button

    '''<summary>
    '''btPIDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPIDelete As Global.FineUI.Button

    '''<summary>
    '''btPIRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPIRefresh As Global.FineUI.Button

    '''<summary>
    '''btPhotoNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPhotoNew As Global.FineUI.Button

    '''<summary>
    '''btPhotoSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPhotoSave As Global.FineUI.Button

    '''<summary>
    '''btPhotoClone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPhotoClone As Global.FineUI.Button

    '''<summary>
    '''btPhotoDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPhotoDelete As Global.FineUI.Button

    '''<summary>
    '''btPhotoRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btPhotoRefresh As Global.FineUI.Button

    '''<summary>
    '''btRiskNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btRiskNew As Global.FineUI.Button

    '''<summary>
    '''btRiskSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btRiskSave As Global.FineUI.Button

    '''<summary>
    '''btRiskClone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btRiskClone As Global.FineUI.Button

    '''<summary>
    '''btRiskDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btRiskDelete As Global.FineUI.Button

    '''<summary>
    '''btRiskRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btRiskRefresh As Global.FineUI.Button

    '''<summary>
    '''btChallengeNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btChallengeNew As Global.FineUI.Button

    '''<summary>
    '''btChallengeSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btChallengeSave As Global.FineUI.Button

    '''<summary>
    '''btChallengeClone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btChallengeClone As Global.FineUI.Button

    '''<summary>
    '''btChallengeDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btChallengeDelete As Global.FineUI.Button

    '''<summary>
    '''btChallengeRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btChallengeRefresh As Global.FineUI.Button

    '''<summary>
    '''btScopeNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btScopeNew As Global.FineUI.Button

    '''<summary>
    '''btScopeSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btScopeSave As Global.FineUI.Button

    '''<summary>
    '''btScopeClone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btScopeClone As Global.FineUI.Button

    '''<summary>
    '''btScopeDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btScopeDelete As Global.FineUI.Button

    '''<summary>
    '''btScopeRefresh control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btScopeRefresh As Global.FineUI.Button

    '''<summary>
    '''btSiteVisitNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btSiteVisitNew As Global.FineUI.Button

    '''<summary>
    '''btSiteVisitSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btSiteVisitSave As Global.FineUI.Button

    '''<summary>
    '''btSiteVisitClone control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btSiteVisitClone As Global.FineUI.Button

    '''<summary>
    '''btSiteVisitDelete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Private WithEvents btSiteVisitDelete As Global.FineUI.Button
End Class
