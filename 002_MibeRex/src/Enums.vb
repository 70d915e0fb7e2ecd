''' <summary>The external calendar of Setup's ExportCal (0: none chosen).</summary>
Public Enum MibeRexExportImportProduct
    GoogleCalendar = 1
    OutlookCalendar = 2
    OutlookDotCom = 3
End Enum

''' <summary>Which of MsgBoxCustom's buttons closed it.</summary>
Public Enum DialogBoxResult
    Button1
    Button2
    Button3
End Enum

''' <summary>Which of MsgBoxCustom's radio buttons was checked.</summary>
Public Enum DialogRadioResult
    RadioButton1
    RadioButton2
    RadioButton3
    RadioButton4
End Enum
