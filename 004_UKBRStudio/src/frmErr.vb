''' <summary>
''' A Windows Forms dialog that shows the user a numbered error as three parts: what failed, the
''' likely cause and a suggested fix. The constructor takes an integer ID, puts it into the window
''' title and passes it to SetError. SetError picks the three texts with a Select Case, tidies them
''' and writes them into three labels. IDs 2001 to 2053 each have their own wording, and any other
''' ID falls through to a generic message. The OK button only closes the form.
''' </summary>
Public Class frmErr

    ''' <summary>
    ''' The title is built by string concatenation, so an ID of 2009 gives "An error has occured.
    ''' ID#2009". SetError has to run after InitializeComponent, because the labels it writes to
    ''' exist only once the designer code has created them. Passing an ID outside 2001 to 2053,
    ''' including zero or a negative number, does not fail; it shows the generic fallback text
    ''' instead.
    ''' </summary>
    Public Sub New(errorID As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'Set Title
        Me.Text = "An error has occured. ID#" + errorID.ToString

        'Set error properties based upon errorID
        SetError(errorID)

    End Sub

    ''' <summary>
    ''' Maps an ID to an error, cause and solution text, normalises them, and fills lblErrorDesc,
    ''' lblCauseDesc and lblSolDesc. Each call replaces all three labels completely, so calling it
    ''' again with another ID leaves nothing from the earlier ID behind.
    ''' </summary>
    Private Sub SetError(id As Integer)

        ' A single Dim with one As clause gives all three variables the String type.
        Dim err, causes, sol As String

        ' Starting each variable as a string means the Trim calls after the Select always have a
        ' value to act on, although every branch, Case Else included, assigns all three.
        err = ""
        causes = ""
        sol = ""

        ' Each case matches one exact integer and no ranges are used, so an ID selects at most one
        ' branch; anything unmatched goes to Case Else.
        Select Case id

            Case 2001
                ' The literals in the numbered cases carry leading and trailing tab characters,
                ' which the Trim calls after the Select remove before display.
                err = "	Failed cleaning up Building Set data.	"
                causes = "	The section of the Project file allocated for the actual building for the current run has not been correctly initialised.	"
                sol = "	Attempt to create a new run.	"

            Case 2002
                err = "	Failed creating filepath for Actual .tbd file.	"
                causes = "	The source .tbd filepath is either undefined or malformed.	"
                sol = "	Ensure the source .tbd file has only simple punctuation symbols.	"

            Case 2003
                err = "	Failed to create a copy of the source .tbd for actual .tbd creation.	"
                causes = "	Either the source .tbd or actual .tbd files are in use.  Alternatively the source .tbd has been moved or deleted.	"
                sol = "	Ensure the source .tbd and actual .tbd files are not in use and that the source .tbd file is in the correct location.	"

            Case 2004
                err = "	Failed opening Actual .tbd file.	"
                causes = "	Either the actual .tbd file is already in use or has not been correctly copied from the source .tbd.	"
                sol = "	Ensure the actual .tbd is not already in use.	"

            Case 2005
                err = "	Building Element U-Values could not be updated.	"
                causes = "	The source .tbd file was unable to be opened.	"
                sol = "	Ensure the source .tbd is not already in use.	"

            Case 2006
                err = "	Failed calculating building element U-Value.	"
                causes = "	Building element is invalid.	"
                sol = "	Open source .tbd and ensure all building elements are valid.	"

            Case 2007
                err = "	Failed calculating weighted U-Values	"
                causes = "	Unexpected mathematical error. Possible divide by zero.	"
                sol = "	Open source .tbd and ensure all building elements are valid.	"

            Case 2008
                err = "	Failed updating BRUKL check 2	"
                causes = "	Unexpected weighted U-Value error.	"
                sol = "	Open source .tbd and ensure all building elements are valid.	"

            ' This text is identical to that of 2011 and 2013, so for the user only the ID in the
            ' title tells these three errors apart.
            Case 2009
                err = "	Zone not found in zones list.	"
                causes = "	Most likely cause is failure to re-import the source .tbd after changes have been made.	"
                sol = "	Re-import the source .tbd.	"

            Case 2010
                err = "	Unexpected generation error.	"
                causes = "	An error was caused at the internal condition set-up stage.	"
                sol = "	Unknown.	"

            Case 2011
                err = "	Zone not found in zones list.	"
                causes = "	Most likely cause is failure to re-import the source .tbd after changes have been made.	"
                sol = "	Re-import the source .tbd.	"

            ' 2012 and 2014 share the same wording, as do 2028 and 2045, and 2023 and 2053 share
            ' the same error line but give different causes.
            Case 2012
                err = "	Failed retrieving zone lighting information.	"
                causes = "	Badly formed lighting details for zone.	"
                sol = "	Unknown.	"

            Case 2013
                err = "	Zone not found in zones list.	"
                causes = "	Most likely cause is failure to re-import the source .tbd after changes have been made.	"
                sol = "	Re-import the source .tbd.	"

            Case 2014
                err = "	Failed retrieving zone lighting information.	"
                causes = "	Badly formed lighting details for zone.	"
                sol = "	Unknown.	"

            Case 2015
                err = "	Failed setting actual daylight factor.	"
                causes = "	Badly formed lighting details for zone.	"
                sol = "	Unknown.	"

            Case 2016
                err = "	Failed setting notional daylight factor.	"
                causes = "	Badly formed lighting details for zone.	"
                sol = "	Unknown.	"

            Case 2017
                err = "	Failed setting reference daylight factor.	"
                causes = "	Badly formed lighting details for zone.	"
                sol = "	Unknown.	"

            Case 2018
                err = "	Failed setting actual lighting function.	"
                causes = "	Badly formed lighting details for zone.	"
                sol = "	Unknown.	"

            Case 2019
                err = "	Failed setting notional lighting function.	"
                causes = "	Badly formed lighting details for zone.	"
                sol = "	Unknown.	"

            Case 2020
                err = "	Failed setting reference lighting function.	"
                causes = "	Badly formed lighting details for zone.	"
                sol = "	Unknown.	"

            Case 2021
                err = "	Failed adjusting actual internal conditions.	"
                causes = "	Badly formed internal condition details for zone.	"
                sol = "	Unknown.	"

            Case 2022
                err = "	Failed calculating actual building alpha.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            ' Many entries give "Unknown." as the cause or solution; after normalisation these
            ' still receive the support sentence, so the solution label reads "Unknown. Contact
            ' support if the problem persists."
            Case 2023
                err = "	Failed creating NCM heating design day.	"
                causes = "	Unknown.	"
                sol = "	Unknown.	"

            Case 2024
                err = "	Failed initialisation of notional generation.	"
                causes = "	Unknown.	"
                sol = "	Unknown.	"

            Case 2025
                err = "	Failed exporting 3D model.	"
                causes = "	Unknown - check 3D model.	"
                sol = "	Open 3D model for further details.	"

            Case 2026
                err = "	Failed to create a copy of the source .tbd for notional .tbd creation.	"
                causes = "	Either the source .tbd or notional .tbd files are in use.  Alternatively the source .tbd has been moved or deleted.	"
                sol = "	Ensure the source .tbd and notional .tbd files are not in use and that the source .tbd file is in the correct location.	"

            Case 2027
                err = "	Failed opening Notional .tbd file.	"
                causes = "	Either the notional .tbd file is already in use or has not been correctly copied from the source .tbd.	"
                sol = "	Ensure the notional .tbd is not already in use.	"

            Case 2028
                err = "	Failed removing airscoops from building.	"
                causes = "	Badly formed airscoop data.	"
                sol = "	Unknown.	"

            Case 2029
                err = "	Failed initialisation of notional building elements.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2030
                err = "	Failed adding notional building elements.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2031
                err = "	Failed retrieving building element information.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2032
                err = "	Failed calculating glazing proportion.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2033
                err = "	Failed opening Construction database.	"
                causes = "	Unknown.	"
                sol = "	Check corrent construction database has been selected and that it isn't already in use.	"

            Case 2034
                err = "	Failed assigning notional constructions.	"
                causes = "	Unknown.	"
                sol = "	Unknown.	"

            Case 2035
                err = "	Failed calculating notional daylight factors.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2036
                err = "	Failed applying notional daylight factors.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2037
                err = "	Failed setting notional internal conditions.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2038
                err = "	Failed altering notional internal conditions daylighting.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2039
                err = "	Failed altering notional lighting gain.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2040
                err = "	Failed altering notional internal conditions.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2041
                err = "	Failed calculating notional building alpha.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2042
                err = "	Failed creating notional NCM heating design day.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2043
                err = "	Failed creating reference .tbd file.	"
                causes = "	Either the source .tbd or reference .tbd files are in use.  Alternatively the source .tbd has been moved or deleted.	"
                sol = "	Ensure the source .tbd and reference .tbd files are not in use and that the source .tbd file is in the correct location.	"

            Case 2044
                err = "	Failed opening reference .tbd file.	"
                causes = "	Either the reference .tbd file is already in use or has not been correctly copied from the source .tbd.	"
                sol = "	Ensure the reference .tbd is not already in use.	"

            Case 2045
                err = "	Failed removing airscoops from building.	"
                causes = "	Badly formed airscoop data.	"
                sol = "	Unknown.	"

            Case 2046
                err = "	Failed applying reference building elements.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2047
                err = "	Failed altering reference internal conditions based upon system.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2048
                err = "	Failed calculating reference daylight factors.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2049
                err = "	Failed applying reference daylight factors.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2050
                err = "	Failed adjusting reference internal condition lighting gain.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2051
                err = "	Failed adjusting reference internal conditions.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2052
                err = "	Failed calculating reference building alpha.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            Case 2053
                err = "	Failed creating NCM heating design day.	"
                causes = "	Badly formed building data.	"
                sol = "	Unknown.	"

            ' The fallback strings have no surrounding tabs, so Trim leaves them unchanged. The
            ' support sentence is still appended, which makes the solution end in two requests to
            ' contact support.
            Case Else
                err = "Unexpected error."
                causes = "Unknown."
                sol = "Send your source t3d, tbd files and this tplp file to tech support citing the circumstances that cause this error to occur."

        End Select

        ' String.Trim strips leading and trailing white space, tabs included. For example, the
        ' 2009 error text loses its tabs and becomes "Zone not found in zones list."
        err = err.Trim()
        causes = causes.Trim()
        ' Trimming before appending keeps exactly one space before the added sentence. For 2009
        ' the result is "Re-import the source .tbd. Contact support if the problem persists." If
        ' the append came first, the trailing tab would sit between the two sentences.
        sol = sol.Trim() + " Contact support if the problem persists."

        ' The labels are assigned only after all three strings are final, so they never show an
        ' untrimmed or unfinished value.
        lblErrorDesc.Text = err
        lblCauseDesc.Text = causes
        lblSolDesc.Text = sol

    End Sub

    ''' <summary>
    ''' The Handles clause wires this method to the button's Click event. Close ends the dialog
    ''' without setting any other state, so callers get no information from this form beyond its
    ''' having been closed.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
