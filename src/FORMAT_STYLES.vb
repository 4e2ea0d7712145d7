''' <summary>
''' Report layouts stored in My.Settings.FormatStyle: 0 is the 21-column standard layout; any other
''' value selects the 27-column layout.
''' </summary>
Public Enum FORMAT_STYLES
    STANDARD = 0
End Enum
