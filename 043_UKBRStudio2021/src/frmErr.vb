''' <summary>
''' This dialog shows one numbered compliance-run failure with a description, a likely cause and a
''' suggested solution. If an exception is passed in, it can also show that exception's message and
''' stack trace.
''' </summary>
Public Class frmErr

    'Record to store details of exception when passed in
    Private detailsField As Exception = Nothing
    'Row for details display
    Private Const detailsRow As Integer = 3

    ''' <summary>
    ''' InitializeComponent must run first because every control is Nothing until it does. The title
    ''' must be set before SetError, because SetError writes Me.Text to the console as its first log
    ''' line. The details row is always hidden at start, even when an exception is given.
    ''' </summary>
    Sub New(errorID As Integer, Optional ByRef details As Exception = Nothing)

        'Set-up components
        InitializeComponent()

        'Store details if given or nothing
        detailsField = details

        'Hide details.
        HideDetails()

        'Set title depending on error id and add
        Me.Text = "An error has occured. ID#" & errorID.ToString()

        'Set the error to be displayed
        SetError(errorID, details)

    End Sub

    ''' <summary>
    ''' Row 3 is where the designer places lblDetails and txtDetails. If that layout changes,
    ''' detailsRow must be changed to match or the wrong row will collapse. The row is hidden by
    ''' making it zero high, not by hiding its controls.
    ''' </summary>
    Private Sub HideDetails()
        'Set the row containing error details to hidden and size zero

        'Hide row
        tlpError.RowStyles(detailsRow).SizeType = SizeType.Absolute
        ' The height only takes effect while the size type is Absolute, which is why the size type
        ' is set first. The designer gives this row 50 pixels, so skipping this step would leave a
        ' 50-pixel band showing the "[details]" placeholder.
        tlpError.RowStyles(detailsRow).Height = 0

    End Sub

    ''' <summary>
    ''' AutoSize makes the row ignore the zero height set by HideDetails. The row then grows to fit
    ''' the message and stack trace in txtDetails. Nothing in this form sets the row back to hidden
    ''' after this.
    ''' </summary>
    Private Sub ShowDetails()
        'Show details row

        'Show row
        tlpError.RowStyles(detailsRow).SizeType = SizeType.AutoSize

    End Sub

    'Set the error appropriately
    Private Sub SetError(id As Integer, Optional ByRef details As Exception = Nothing)

        'Declare details
        Dim errorDesc As String = ""
        ' The defaults are empty strings rather than Nothing so the Trim calls below can always
        ' run. Every case, including Case Else, assigns all three values anyway.
        Dim cause As String = ""
        Dim solution As String = ""

        'Store details passed in
        detailsField = details

        ' If details is not nothing then make details button visible
        If detailsField IsNot Nothing Then

            'Make button visible
            btnDetails.Visible = True

            'Set details text
            txtDetails.Text = detailsField.Message & vbNewLine & detailsField.StackTrace

        Else

            'Hide button
            btnDetails.Visible = False

        End If

        ' Several IDs share the same wording, for example 2009, 2011 and 2013, or 2015 to 2020.
        ' Only the ID in the title tells the user which one was raised, so keep IDs distinct when
        ' adding cases.
        Select Case id
            Case 2001 'Failed cleaning up BuildingSet data
                ' The tab padding on each string is removed by the Trim calls after the Select, so
                ' it never reaches the labels.
                errorDesc = vbTab & "Failed cleaning up Building Set data." & vbTab
                cause = vbTab & "The section of the Project file allocated for the actual building for the current run has not been correctly initialised." & vbTab
                solution = vbTab & "Attempt to create a new run." & vbTab

            Case 2002 'Failed creating Actual filepath
                errorDesc = vbTab & "Failed creating filepath for Actual .tbd file." & vbTab
                cause = vbTab & "The source .tbd filepath is either undefined or malformed." & vbTab
                solution = vbTab & "Ensure the source .tbd file has only simple punctuation symbols." & vbTab

            Case 2003 'Failed making a copy of the source .tbd file for actual .tbd creation
                errorDesc = vbTab & "Failed to create a copy of the source .tbd for actual .tbd creation." & vbTab
                cause = vbTab & "Either the source .tbd or actual .tbd files are in use.  Alternatively the source .tbd has been moved or deleted." & vbTab
                solution = vbTab & "Ensure the source .tbd and actual .tbd files are not in use and that the source .tbd file is in the correct location." & vbTab

            Case 2004 'Failed opening Actual .tbd file
                errorDesc = vbTab & "Failed opening Actual .tbd file." & vbTab
                cause = vbTab & "Either the actual .tbd file is already in use or has not been correctly copied from the source .tbd." & vbTab
                solution = vbTab & "Ensure the actual .tbd is not already in use." & vbTab

            Case 2005 'Failed updating U-Values
                errorDesc = vbTab & "Building Element U-Values could not be updated." & vbTab
                cause = vbTab & "The source .tbd file was unable to be opened." & vbTab
                solution = vbTab & "Ensure the source .tbd is not already in use." & vbTab

            Case 2006 'Failed calculating a building element U-Value
                errorDesc = vbTab & "Failed calculating building element U-Value." & vbTab
                cause = vbTab & "Building element is invalid." & vbTab
                solution = vbTab & "Open source .tbd and ensure all building elements are valid." & vbTab

            Case 2007 'Failed calculating weighted U-Values
                errorDesc = vbTab & "Failed calculating weighted U-Values" & vbTab
                cause = vbTab & "Unexpected mathematical error. Possible divide by zero." & vbTab
                solution = vbTab & "Open source .tbd and ensure all building elements are valid." & vbTab

            Case 2008 'Failed adjusting check 2 of BRUKL
                errorDesc = vbTab & "Failed updating BRUKL check 2" & vbTab
                cause = vbTab & "Unexpected weighted U-Value error." & vbTab
                solution = vbTab & "Open source .tbd and ensure all building elements are valid." & vbTab

            Case 2009 'Zone not found
                errorDesc = vbTab & "Zone not found in zones list." & vbTab
                cause = vbTab & "Most likely cause is failure to re-import the source .tbd after changes have been made." & vbTab
                solution = vbTab & "Re-import the source .tbd." & vbTab

            Case 2010 'Failed initialising generation
                errorDesc = vbTab & "Unexpected generation error." & vbTab
                cause = vbTab & "An error was caused at the internal condition set-up stage." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2011 'Zone not found
                errorDesc = vbTab & "Zone not found in zones list." & vbTab
                cause = vbTab & "Most likely cause is failure to re-import the source .tbd after changes have been made." & vbTab
                solution = vbTab & "Re-import the source .tbd." & vbTab

            Case 2012 'Failed retrieving zone lighting information
                errorDesc = vbTab & "Failed retrieving zone lighting information." & vbTab
                cause = vbTab & "Badly formed lighting details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2013 'Zone not found
                errorDesc = vbTab & "Zone not found in zones list." & vbTab
                cause = vbTab & "Most likely cause is failure to re-import the source .tbd after changes have been made." & vbTab
                solution = vbTab & "Re-import the source .tbd." & vbTab

            Case 2014 'Failed retrieving zone lighting information
                errorDesc = vbTab & "Failed retrieving zone lighting information." & vbTab
                cause = vbTab & "Badly formed lighting details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2015 'Failed setting actual daylight factor
                errorDesc = vbTab & "Failed setting actual daylight factor." & vbTab
                cause = vbTab & "Badly formed lighting details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2016 'Failed setting notional daylight factor
                errorDesc = vbTab & "Failed setting notional daylight factor." & vbTab
                cause = vbTab & "Badly formed lighting details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2017 'Failed setting reference daylight factor
                errorDesc = vbTab & "Failed setting reference daylight factor." & vbTab
                cause = vbTab & "Badly formed lighting details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2018 'Failed setting actual lighting function
                errorDesc = vbTab & "Failed setting actual lighting function." & vbTab
                cause = vbTab & "Badly formed lighting details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2019 'Failed setting notional lighting function
                errorDesc = vbTab & "Failed setting notional lighting function." & vbTab
                cause = vbTab & "Badly formed lighting details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2020 'Failed setting reference lighting function
                errorDesc = vbTab & "Failed setting reference lighting function." & vbTab
                cause = vbTab & "Badly formed lighting details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2021 'Failed adjusting actual internal conditions
                errorDesc = vbTab & "Failed adjusting actual internal conditions." & vbTab
                cause = vbTab & "Badly formed internal condition details for zone." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2022 'Failed calculating Actual Building Alpha
                errorDesc = vbTab & "Failed calculating actual building alpha." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2023 'Failed creating NCM heating design day
                errorDesc = vbTab & "Failed creating NCM heating design day." & vbTab
                cause = vbTab & "Unknown." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2024 'Failed initialisation of notional generation
                errorDesc = vbTab & "Failed initialisation of notional generation." & vbTab
                cause = vbTab & "Unknown." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2025 'Export 3D failure
                errorDesc = vbTab & "Failed exporting 3D model." & vbTab
                cause = vbTab & "Unknown - check 3D model." & vbTab
                solution = vbTab & "Open 3D model for further details." & vbTab

            Case 2026 'Failed to copy .tbd for Notional TBD creation
                errorDesc = vbTab & "Failed to create a copy of the source .tbd for notional .tbd creation." & vbTab
                cause = vbTab & "Either the source .tbd or notional .tbd files are in use.  Alternatively the source .tbd has been moved or deleted." & vbTab
                solution = vbTab & "Ensure the source .tbd and notional .tbd files are not in use and that the source .tbd file is in the correct location." & vbTab

            Case 2027 'Failed opening Notional .tbd
                errorDesc = vbTab & "Failed opening Notional .tbd file." & vbTab
                cause = vbTab & "Either the notional .tbd file is already in use or has not been correctly copied from the source .tbd." & vbTab
                solution = vbTab & "Ensure the notional .tbd is not already in use." & vbTab

            Case 2028 'Failed removing airscoops from building geometry
                errorDesc = vbTab & "Failed removing airscoops from building." & vbTab
                cause = vbTab & "Badly formed airscoop data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2029 'Failed initialising Notional Building Elements
                errorDesc = vbTab & "Failed initialisation of notional building elements." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2030 'Failed adding Notional Building Elements
                errorDesc = vbTab & "Failed adding notional building elements." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2031 'Failed retrieving BuildingElement Information
                errorDesc = vbTab & "Failed retrieving building element information." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2032 'Failed calculating glazing proportion
                errorDesc = vbTab & "Failed calculating glazing proportion." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2033 'Failed opening Construction Database
                errorDesc = vbTab & "Failed opening Construction database." & vbTab
                cause = vbTab & "Unknown." & vbTab
                solution = vbTab & "Check correct construction database has been selected and that it isn't already in use." & vbTab

            Case 2034 'Failed assigning notional constructions
                errorDesc = vbTab & "Failed assigning notional constructions." & vbTab
                cause = vbTab & "Unknown." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2035 'Failed calculating notional daylight factors
                errorDesc = vbTab & "Failed calculating notional daylight factors." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2036 'Failed applying notional daylight factors
                errorDesc = vbTab & "Failed applying notional daylight factors." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2037 'Failed setting notional internal conditions
                errorDesc = vbTab & "Failed setting notional internal conditions." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2038 'Failed altering notional internal conditions daylighting
                errorDesc = vbTab & "Failed altering notional internal conditions daylighting." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2039 'Failed adjusting notional lighting gain
                errorDesc = vbTab & "Failed altering notional lighting gain." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2040 'Failed adjusting notional internal conditions
                errorDesc = vbTab & "Failed altering notional internal conditions." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2041 ' Failed calculating notional building alpha
                errorDesc = vbTab & "Failed calculating notional building alpha." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2042 ' Failed creating notional NCM heating design day
                errorDesc = vbTab & "Failed creating notional NCM heating design day." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2043 'Failed to copy .tbd for Reference TBD creation
                errorDesc = vbTab & "Failed creating reference .tbd file." & vbTab
                cause = vbTab & "Either the source .tbd or reference .tbd files are in use.  Alternatively the source .tbd has been moved or deleted." & vbTab
                solution = vbTab & "Ensure the source .tbd and reference .tbd files are not in use and that the source .tbd file is in the correct location." & vbTab

            Case 2044 ' Failed opening Reference TBD
                errorDesc = vbTab & "Failed opening reference .tbd file." & vbTab
                cause = vbTab & "Either the reference .tbd file is already in use or has not been correctly copied from the source .tbd." & vbTab
                solution = vbTab & "Ensure the reference .tbd is not already in use." & vbTab

            Case 2045 ' Failed removing airscoops from building geometry
                errorDesc = vbTab & "Failed removing airscoops from building." & vbTab
                cause = vbTab & "Badly formed airscoop data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2046 'Failed applying Reference Building Elements
                errorDesc = vbTab & "Failed applying reference building elements." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2047 'Failed altering reference internal conditions based upon system
                errorDesc = vbTab & "Failed altering reference internal conditions based upon system." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2048 'Failed calculating reference daylight factors
                errorDesc = vbTab & "Failed calculating reference daylight factors." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2049 'Failed applying reference daylight factors
                errorDesc = vbTab & "Failed applying reference daylight factors." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2050 'Failed adjusting reference internal condition lighting gain
                errorDesc = vbTab & "Failed adjusting reference internal condition lighting gain." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2051 'Failed adjusting reference internal conditions
                errorDesc = vbTab & "Failed adjusting reference internal conditions." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2052 'Failed calculating Reference Building Alpha
                errorDesc = vbTab & "Failed calculating reference building alpha." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2053 'Failed creating NCM heating design day
                errorDesc = vbTab & "Failed creating NCM heating design day." & vbTab
                cause = vbTab & "Badly formed building data." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2054 'Failed removing unused Internal Conditions
                errorDesc = vbTab & "Failed removing unused Internal Conditions." & vbTab
                cause = vbTab & "Unknown." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2055 'Failed to overwrite existing run
                ' Spaces are used here instead of tabs. Trim removes both, so this case is
                ' displayed the same way as the others.
                errorDesc = " Failed to overwrite existing run. "
                cause = " Target run folder has been moved, renamed, or deleted. "
                solution = " Ensure that the target run folder exists, or make a new run instead of trying to overwrite an old one. "


            Case 2056 'Rooflight U-Value overwrite failed
                ' There is no trailing tab on this description; the trailing space is removed by
                ' Trim the same way.
                errorDesc = vbTab & "Failed adjusting rooflight U-Values. "
                cause = vbTab & "Unknown." & vbTab
                solution = vbTab & "Unknown." & vbTab

            Case 2057 'Additional heat transfer overwrite failed
                errorDesc = vbTab & "Failed adjusting Actual building additional heat transfer. "
                cause = vbTab & "Unknown." & vbTab
                solution = vbTab & "Unknown." & vbTab


            ' This case is reached for any ID not listed above, such as 0 or 2058. New IDs
            ' therefore show this generic text until a case is added for them.
            Case Else
                errorDesc = "Unexpected error."
                cause = "Unknown."
                solution = "Send your source t3d, tbd files and this tplp2021 file to tech support citing the circumstances that cause this error to occur."
        End Select

        'Clean details for display
        errorDesc = errorDesc.Trim
        cause = cause.Trim
        ' The sentence is added to every solution, including the "Unknown." ones. For example, the
        ' solution for 2023 is shown as "Unknown. Contact support if the problem persists."
        solution = solution.Trim & " Contact support if the problem persists."

        'Set labels
        lblErrorDesc.Text = errorDesc
        ' Cause and solution labels are AutoSize, so long text widens the grid row instead of
        ' being clipped. The description label is not AutoSize and keeps its designer height.
        lblCauseDesc.Text = cause
        lblSolDesc.Text = solution

        'Write to console log
        Console.WriteLine(Me.Text)
        Console.WriteLine(errorDesc)
        Console.WriteLine(cause)
        Console.WriteLine(solution)

    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The Details button is visible only when an exception was passed in, so this handler only
    ''' runs when txtDetails holds its message and stack trace.
    ''' </summary>
    Private Sub btnDetails_Click(sender As Object, e As EventArgs) Handles btnDetails.Click
        ShowDetails()
    End Sub
End Class
