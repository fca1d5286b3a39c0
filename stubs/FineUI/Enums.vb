' Stands in for FineUI: the enums the project uses, with FineUI 3's numbers where the code casts them.

Public Enum Icon
    None = 0
    Accept = 1
    Add = 2
    ApplicationDelete = 7
    ApplicationFormAdd = 12
    ArrowRedo = 75
    BuildingAdd = 192
    BulletPurple = 232
    Cancel = 283
    Cross = 455
    DatabaseEdit = 482
    Decline = 508
    Delete = 509
    Disk = 512
    DiskUpload = 521
    Folder = 883
    FolderAdd = 884
    FolderUp = 914
    NextGreen = 1116
    PageExcel = 1149
    PageLightning = 1159
    PageWhiteGo = 1200
    PageWhitePut = 1217
    PreviousGreen = 1300
    Report = 1320
    TagBlue = 1534
    Shape = 5001
    DataEdit = 5002
    PageUpload = 5003
    TableComponent = 5004
    TableRowNext = 5005
    TableRowPrevious = 5006
End Enum

Public Enum TextAlign
    Left = 0
    Right = 2
End Enum

Public Enum IconAlign
    Top = 0
    Right = 1
    Bottom = 2
    Left = 3
End Enum

Public Enum ButtonSize
    Small = 0
    [Default] = 3
End Enum

Public Enum ArrowAlign
    Right = 0
End Enum

Public Enum MessageBoxIcon
    Information = 0
    Warning = 1
    [Error] = 3
End Enum

Public Enum TriggerIcon
    Search = 1
End Enum

Public Enum Layout
    Fit = 1
    Region = 10
End Enum
