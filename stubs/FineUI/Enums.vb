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
    Center = 1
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
    Medium = 1
    Large = 2
    [Default] = 3
End Enum

Public Enum ArrowAlign
    Right = 0
    Bottom = 1
End Enum

Public Enum MessageBoxIcon
    Information = 0
    Warning = 1
    Question = 2
    [Error] = 3
End Enum

Public Enum TriggerIcon
    None = 0
    Search = 1
    Clear = 2
    [Date] = 3
End Enum

Public Enum Layout
    Container = 0
    Fit = 1
    Anchor = 2
    Absolute = 3
    Column = 4
    Form = 5
    HBox = 6
    VBox = 7
    Table = 8
    Accordion = 9
    Region = 10
End Enum
