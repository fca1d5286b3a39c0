Option Strict On
Option Explicit On


Partial Public Class frmGISProjects

    '''<summary>
    '''PageManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents PageManager1 As Global.FineUI.PageManager

    '''<summary>
    '''frmComment control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents frmComment As Global.FineUI.Window

    '''<summary>
    '''tblComment control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblComment As Global.FineUI.Toolbar

    '''<summary>
    '''ToolbarFill1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ToolbarFill1 As Global.FineUI.ToolbarFill

    '''<summary>
    '''txtAddComment control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAddComment As Global.FineUI.TextArea

    '''<summary>
    '''RegionPanel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents RegionPanel1 As Global.FineUI.RegionPanel

    '''<summary>
    '''regLeft control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regLeft As Global.FineUI.Region

    '''<summary>
    '''tblLeft control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblLeft As Global.FineUI.Toolbar

    '''<summary>
    '''grdViews control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents grdViews As Global.FineUI.Grid

    '''<summary>
    '''regCenter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents regCenter As Global.FineUI.Region

    '''<summary>
    '''tblCenter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblCenter As Global.FineUI.Toolbar

    '''<summary>
    '''tblBottom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tblBottom As Global.FineUI.Toolbar

    '''<summary>
    '''SimpleForm1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents SimpleForm1 As Global.FineUI.Form

    '''<summary>
    '''txtBID control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBID As Global.FineUI.TextBox

    '''<summary>
    '''txtBProjectName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBProjectName As Global.FineUI.TextBox

    '''<summary>
    '''cboMapType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboMapType As Global.FineUI.DropDownList

    '''<summary>
    '''chkDisableClear control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDisableClear As Global.FineUI.CheckBox

    '''<summary>
    '''chkDisableDefaultUI control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDisableDefaultUI As Global.FineUI.CheckBox

    '''<summary>
    '''chkDisableDoubleClickZoom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDisableDoubleClickZoom As Global.FineUI.CheckBox

    '''<summary>
    '''chkDisableKeyboardShortCuts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDisableKeyboardShortCuts As Global.FineUI.CheckBox

    '''<summary>
    '''chkDraggable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkDraggable As Global.FineUI.CheckBox

    '''<summary>
    '''chkEnableMapTypeControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableMapTypeControl As Global.FineUI.CheckBox

    '''<summary>
    '''cboMapTypeControlPosition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboMapTypeControlPosition As Global.FineUI.DropDownList

    '''<summary>
    '''cboMapTypeControlStyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboMapTypeControlStyle As Global.FineUI.DropDownList

    '''<summary>
    '''chkEnableOverviewMapControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableOverviewMapControl As Global.FineUI.CheckBox

    '''<summary>
    '''chkOverviewMapControlOpen control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkOverviewMapControlOpen As Global.FineUI.CheckBox

    '''<summary>
    '''chkEnablePanControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnablePanControl As Global.FineUI.CheckBox

    '''<summary>
    '''cboPanControlPosition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboPanControlPosition As Global.FineUI.DropDownList

    '''<summary>
    '''chkEnableReverseGeocoding control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableReverseGeocoding As Global.FineUI.CheckBox

    '''<summary>
    '''chkEnableRotateControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableRotateControl As Global.FineUI.CheckBox

    '''<summary>
    '''cboRotateControlPosition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboRotateControlPosition As Global.FineUI.DropDownList

    '''<summary>
    '''chkEnableScaleControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableScaleControl As Global.FineUI.CheckBox

    '''<summary>
    '''cboScaleControlPosition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboScaleControlPosition As Global.FineUI.DropDownList

    '''<summary>
    '''cboScaleControlStype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboScaleControlStype As Global.FineUI.DropDownList

    '''<summary>
    '''chkEnableScrollWheelZoom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableScrollWheelZoom As Global.FineUI.CheckBox

    '''<summary>
    '''chkEnableStreetViewControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableStreetViewControl As Global.FineUI.CheckBox

    '''<summary>
    '''cboStreetViewPosition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboStreetViewPosition As Global.FineUI.DropDownList

    '''<summary>
    '''chkEnableZoomControl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkEnableZoomControl As Global.FineUI.CheckBox

    '''<summary>
    '''cboZoomControlPosition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboZoomControlPosition As Global.FineUI.DropDownList

    '''<summary>
    '''cboZoomControlStyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboZoomControlStyle As Global.FineUI.DropDownList

    '''<summary>
    '''cboNavigationControlPosition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboNavigationControlPosition As Global.FineUI.DropDownList

    '''<summary>
    '''cboNavigationControlStyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cboNavigationControlStyle As Global.FineUI.DropDownList

    '''<summary>
    '''chkIsSensor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkIsSensor As Global.FineUI.CheckBox

    '''<summary>
    '''txtBKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBKey As Global.FineUI.TextBox

    '''<summary>
    '''chkShowTraffic control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents chkShowTraffic As Global.FineUI.CheckBox

    '''<summary>
    '''txtBTilt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBTilt As Global.FineUI.TextBox

    '''<summary>
    '''txtBZoom control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBZoom As Global.FineUI.TextBox

    '''<summary>
    '''txtBAPIVersion control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBAPIVersion As Global.FineUI.TextBox

    '''<summary>
    '''txtBLatitude control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBLatitude As Global.FineUI.TextBox

    '''<summary>
    '''txtBLongitude control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtBLongitude As Global.FineUI.TextBox

End Class
