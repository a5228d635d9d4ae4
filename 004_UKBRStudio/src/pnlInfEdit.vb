''' <summary>
''' Edits the infiltration settings of one UKBRData.SourceSet in a panel owned by a frmTBDWizard:
''' the air permeability, the CIBSE building use type and the building size type. SetSelection hands
''' over the source set, and InitializeForm copies its values into the text box and the two combo
''' boxes while bInit stops the change handlers from reacting. UpdateBuildSize rebuilds the size
''' list from the use type held in eCIBSEBuildType. User edits only reach the controls, the two enum
''' fields and the bChanged flag. Nothing is written to the source set until ApplyChanges reads the
''' controls back and refreshes the parent's tvaInfiltration.
''' </summary>
Public Class pnlInfEdit

    ''' <summary>
    ''' Owner form, used by ApplyChanges to refresh its tvaInfiltration after values are written
    ''' back.
    ''' </summary>
    Public myParent As frmTBDWizard

    ''' <summary>
    ''' True only while InitializeForm fills the controls, so that the SelectedIndexChanged and
    ''' TextChanged handlers ignore selections and text set by code rather than by the user.
    ''' </summary>
    Private bInit As Boolean = False
    ''' <summary>
    ''' Dirty flag: set by every user edit, cleared by ApplyChanges and by InitializeForm when a
    ''' source set is loaded.
    ''' </summary>
    Private bChanged As Boolean = False

    ''' <summary>
    ''' The source set being edited; while it is Nothing, InitializeForm leaves the controls as they
    ''' are and ApplyChanges writes nothing.
    ''' </summary>
    Private selSourceSet As UKBRData.SourceSet

    ''' <summary>
    ''' Working copies of the use type and the size type. UpdateBuildSize uses them to pick the size
    ''' list and the selected size, while ApplyChanges reads the combo boxes instead.
    ''' </summary>
    Private eCIBSEBuildType As UKBRData.CIBSEBuildingUseType
    Private eCIBSEBuildSizeType As UKBRData.CIBSEBuildingSizeType

    Public Sub New(par As frmTBDWizard)
        InitializeComponent()
        myParent = par
    End Sub

    ''' <summary>
    ''' Lets the owner ask whether there are unapplied edits, and reset the flag without applying
    ''' them.
    ''' </summary>
    Public Property Changed As Boolean
        Get
            Return bChanged
        End Get
        Set
            bChanged = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the selection reloads every control from the new source set, so any edits not yet
    ''' applied are discarded.
    ''' </summary>
    Public Sub SetSelection(ss As UKBRData.SourceSet)
        selSourceSet = ss
        InitializeForm()
    End Sub

    ''' <summary>
    ''' Refills cmbBuildSize with the sizes that belong to eCIBSEBuildType and then selects the
    ''' entry equal to eCIBSEBuildSizeType. The integers given to each ComboItem are compared with
    ''' eCIBSEBuildSizeType through EnumValue, so each must equal the CIBSEBuildingSizeType of the
    ''' label beside it. Each use type has its own block of numbers (Dwellings 0–3, Hotel 12–17,
    ''' School 34–37).
    ''' </summary>
    Private Sub UpdateBuildSize()

        cmbBuildSize.Items.Clear()
        Dim i As Integer

        Select Case eCIBSEBuildType
            Case UKBRData.CIBSEBuildingUseType.Dwellings
                Dim Item0 As New ComboItem(0, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_DwelDetSmall))
                Dim Item1 As New ComboItem(1, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_DwelDetLarge))
                Dim Item2 As New ComboItem(2, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_DwelAttachedTer))
                Dim Item3 As New ComboItem(3, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_DwelCorner))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
            Case UKBRData.CIBSEBuildingUseType.PrisonLivingUnit
                Dim Item0 As New ComboItem(4, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_PrisLU_NoEntLobby))
                Dim Item1 As New ComboItem(5, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_PrisLU_SinEntLobby))
                Dim Item2 As New ComboItem(6, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_PrisLU_DblEntLobby))
                Dim Item3 As New ComboItem(7, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_PrisLU_TwoEntLobbies))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
            Case UKBRData.CIBSEBuildingUseType.Hospital_Clinic
                Dim Item0 As New ComboItem(8, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_HospClin_Nur1stFloor))
                Dim Item1 As New ComboItem(9, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_HospClin_NurUpperFloor))
                Dim Item2 As New ComboItem(10, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_HospClin_TheatsClinics))
                Dim Item3 As New ComboItem(11, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_HospClin_Diagnostic))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
            Case UKBRData.CIBSEBuildingUseType.Hotel
                Dim Item0 As New ComboItem(12, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Hotel_3Star))
                Dim Item1 As New ComboItem(13, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Hotel_3StarSuite))
                Dim Item2 As New ComboItem(14, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Hotel_5Star))
                Dim Item3 As New ComboItem(15, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Hotel_5StarSuite))
                Dim Item4 As New ComboItem(16, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Hotel_5StarFlat))
                Dim Item5 As New ComboItem(17, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Hotel_5StarRoom))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
                cmbBuildSize.Items.Add(Item4)
                cmbBuildSize.Items.Add(Item5)
            Case UKBRData.CIBSEBuildingUseType.Laboratory
                Dim Item0 As New ComboItem(18, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Lab_OneCol))
                Dim Item1 As New ComboItem(19, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Lab_TwoCol))
                Dim Item2 As New ComboItem(20, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Lab_ThreeCol))
                Dim Item3 As New ComboItem(21, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Lab_FourCol))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
            Case UKBRData.CIBSEBuildingUseType.Library_Museums_Galleries
                Dim Item0 As New ComboItem(22, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Libr_Small))
                Dim Item1 As New ComboItem(23, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Libr_MedDer))
                Dim Item2 As New ComboItem(24, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Libr_MedAbvLn_Lst))
                Dim Item3 As New ComboItem(25, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Libr_MedAbvLn_Fst))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
            Case UKBRData.CIBSEBuildingUseType.Office
                Dim Item0 As New ComboItem(26, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Office_NatVent))
                Dim Item1 As New ComboItem(27, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Office_DblSded))
                Dim Item2 As New ComboItem(28, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Office_Cellular))
                Dim Item3 As New ComboItem(29, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Office_OpenPlan))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
            Case UKBRData.CIBSEBuildingUseType.Retail
                Dim Item0 As New ComboItem(30, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Retail_Shop))
                Dim Item1 As New ComboItem(31, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Retail_ExclShop))
                Dim Item2 As New ComboItem(32, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Retail_SupMarket))
                Dim Item3 As New ComboItem(33, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_Retail_Storage))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
            Case UKBRData.CIBSEBuildingUseType.School
                Dim Item0 As New ComboItem(34, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_School_LowRise))
                Dim Item1 As New ComboItem(35, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_School_HighRise))
                Dim Item2 As New ComboItem(36, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_School_MMF))
                Dim Item3 As New ComboItem(37, UKBRData.Functions.CIBSEBuildingSizeTypeToString(UKBRData.CIBSEBuildingSizeType.CIBSEBS_School_Class))
                cmbBuildSize.Items.Add(Item0)
                cmbBuildSize.Items.Add(Item1)
                cmbBuildSize.Items.Add(Item2)
                cmbBuildSize.Items.Add(Item3)
        End Select

        Dim bHasSize As Boolean = False

        ' The loop does not stop at the first match. The numbers within one case are distinct, so
        ' at most one entry matches.
        For i = 0 To cmbBuildSize.Items.Count - 1
            If CType(cmbBuildSize.Items(i), ComboItem).EnumValue = eCIBSEBuildSizeType Then
                cmbBuildSize.SelectedIndex = i
                bHasSize = True
            End If
        Next

        ' The stored size often belongs to another use type. For example, after switching from
        ' Office (28) to Hotel, the first entry (12) is taken instead. Outside initialisation this
        ' raises cmbBuildSize_SelectedIndexChanged, which copies the new size into
        ' eCIBSEBuildSizeType. A use type the list does not hold (a new source set keeps
        ' UKBRData's own default) lists no sizes, so nothing is selected until a type is picked.
        If Not bHasSize AndAlso cmbBuildSize.Items.Count > 0 Then cmbBuildSize.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Public so the owner can reload the panel. bInit is raised for the whole body and lowered at
    ''' the end, so every selection made here bypasses the handlers.
    ''' </summary>
    Public Sub InitializeForm()

        bInit = True

        ' With no source set, the text box and combo boxes keep whatever they showed before, and
        ' bChanged is left unchanged.
        If selSourceSet IsNot Nothing Then

            ' Reset before the controls are filled: the TextChanged event raised by the next
            ' assignment returns early under bInit.
            bChanged = False

            txtAirPerm.Text = selSourceSet.AirPermeability
            ' Both enums are loaded before either combo is filled, because the selection loop and
            ' UpdateBuildSize compare against them.
            eCIBSEBuildType = selSourceSet.CIBSEBuildingType
            eCIBSEBuildSizeType = selSourceSet.CIBSEBuildingSize

            cmbBuildType.Items.Clear()
            ' As with the sizes, each item carries its CIBSEBuildingUseType value, since the loop
            ' below compares them through EnumValue.
            Dim Item1 As New ComboItem(UKBRData.CIBSEBuildingUseType.Dwellings, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.Dwellings))
            Dim Item2 As New ComboItem(UKBRData.CIBSEBuildingUseType.PrisonLivingUnit, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.PrisonLivingUnit))
            Dim Item3 As New ComboItem(UKBRData.CIBSEBuildingUseType.Hospital_Clinic, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.Hospital_Clinic))
            Dim Item4 As New ComboItem(UKBRData.CIBSEBuildingUseType.Hotel, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.Hotel))
            Dim Item5 As New ComboItem(UKBRData.CIBSEBuildingUseType.Laboratory, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.Laboratory))
            Dim Item6 As New ComboItem(UKBRData.CIBSEBuildingUseType.Library_Museums_Galleries, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.Library_Museums_Galleries))
            Dim Item7 As New ComboItem(UKBRData.CIBSEBuildingUseType.Office, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.Office))
            Dim Item8 As New ComboItem(UKBRData.CIBSEBuildingUseType.Retail, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.Retail))
            Dim Item9 As New ComboItem(UKBRData.CIBSEBuildingUseType.School, UKBRData.Functions.CIBSEBuildingUseTypeToString(UKBRData.CIBSEBuildingUseType.School))

            cmbBuildType.Items.Add(Item1)
            cmbBuildType.Items.Add(Item2)
            cmbBuildType.Items.Add(Item3)
            cmbBuildType.Items.Add(Item4)
            cmbBuildType.Items.Add(Item5)
            cmbBuildType.Items.Add(Item6)
            cmbBuildType.Items.Add(Item7)
            cmbBuildType.Items.Add(Item8)
            cmbBuildType.Items.Add(Item9)

            ' Runs under bInit, so selecting the stored type does not call UpdateBuildSize through
            ' the handler; it is called explicitly below instead. If no item matches, cmbBuildType
            ' is left with no selection after the Clear.
            For i As Integer = 0 To cmbBuildType.Items.Count - 1
                If CType(cmbBuildType.Items(i), ComboItem).EnumValue = eCIBSEBuildType Then cmbBuildType.SelectedIndex = i
            Next

            ' Still inside bInit, so if the stored size is not in this type's list and entry 0 is
            ' picked, the size handler returns early. In that case eCIBSEBuildSizeType keeps the
            ' stored value and Changed stays False, yet a later ApplyChanges writes the displayed
            ' first size, because it reads the combo.
            UpdateBuildSize()
        End If

        bInit = False

    End Sub

    ''' <summary>
    ''' Updates the use type before calling UpdateBuildSize, because that method picks its list from
    ''' eCIBSEBuildType. The size selection it makes then also runs the size handler, which updates
    ''' eCIBSEBuildSizeType.
    ''' </summary>
    Private Sub cmbBuildType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuildType.SelectedIndexChanged
        If bInit Then Return
        ' SelectedItem is an Object and is converted to ComboItem implicitly; EnumValue then gives
        ' the use type stored when the list was built.
        Dim cbi As ComboItem = cmbBuildType.SelectedItem
        eCIBSEBuildType = cbi.EnumValue
        UpdateBuildSize()
        bChanged = True
    End Sub

    ''' <summary>
    ''' Keeps eCIBSEBuildSizeType in step with the shown size. The next UpdateBuildSize can
    ''' therefore reselect it, but only if the new type's list holds the same number.
    ''' </summary>
    Private Sub cmbBuildSize_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuildSize.SelectedIndexChanged
        If bInit Then Return
        Dim cbi As ComboItem = cmbBuildSize.SelectedItem
        eCIBSEBuildSizeType = cbi.EnumValue
        bChanged = True
    End Sub

    ''' <summary>
    ''' Reloads the controls from the current source set through SetSelection, discarding unapplied
    ''' edits and clearing bChanged when a source set is present.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        SetSelection(selSourceSet)
        If selSourceSet Is Nothing Then Return
        txtAirPerm.Text = selSourceSet.AirPermeability
        eCIBSEBuildType = selSourceSet.CIBSEBuildingType
        eCIBSEBuildSizeType = selSourceSet.CIBSEBuildingSize
    End Sub

    ''' <summary>
    ''' CDbl on text that is not a number raises InvalidCastException. Only that exception is caught
    ''' here and reported; any other error from ApplyChanges propagates.
    ''' </summary>
    Private Sub btnChanges_Click(sender As Object, e As EventArgs) Handles btnChanges.Click
        Try
            ApplyChanges()
        Catch ex As InvalidCastException
            MessageBox.Show("Air permeability must be a number.")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the shown values into the source set and clears the dirty flag. When called directly
    ''' rather than through btnChanges, a conversion failure reaches the caller.
    ''' </summary>
    Public Sub ApplyChanges()
        If selSourceSet IsNot Nothing Then
            ' The conversion is the first step and uses the current culture's number format. If it
            ' fails, nothing in the source set has been changed yet, and bChanged stays True
            ' because the method exits before the reset.
            selSourceSet.AirPermeability = CDbl(txtAirPerm.Text)
            ' Values are taken from the combo boxes, not from eCIBSEBuildType and
            ' eCIBSEBuildSizeType, so what is written is exactly what is displayed.
            Dim cbi As ComboItem = cmbBuildType.SelectedItem
            selSourceSet.CIBSEBuildingType = cbi.EnumValue
            cbi = cmbBuildSize.SelectedItem
            selSourceSet.CIBSEBuildingSize = cbi.EnumValue
            ' Refreshes the owner's tvaInfiltration so that it redraws after the source set
            ' changes.
            myParent.tvaInfiltration.Refresh()
        End If
        ' Cleared even when there is no source set, so Changed reads False after any call.
        bChanged = False
    End Sub

    ''' <summary>
    ''' Any user edit marks the panel dirty, even retyping the original value. The assignment made
    ''' in InitializeForm is ignored because bInit is True then.
    ''' </summary>
    Private Sub txtAirPerm_TextChanged(sender As Object, e As EventArgs) Handles txtAirPerm.TextChanged
        If bInit Then Return
        bChanged = True
    End Sub
End Class
