''' <summary>
''' The kind of profile a frmHrlyProf edits; the value is the form's formType and the profiles' HPType.
''' </summary>
Public Enum HrlyProfType As Short
    GainProf = 1
    ThermoPrf = 2
    HumidPrf = 3
End Enum
