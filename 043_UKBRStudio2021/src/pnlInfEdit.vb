''' <summary>
''' Edits the infiltration settings of a selected source set and its zones: one air permeability
''' value shared by the zones, plus the CIBSE building use type and building size stored on the
''' source set. SetSelection stores the selection and calls InitializeForm, which fills both combo
''' boxes from the source set's stored values. The user's edits go through the event handlers into
''' the eCIBSE fields and set the changed flag. ApplyChanges then writes the text box and combo
''' selections back to the zones and source set and refreshes the parent wizard's infiltration tree
''' view. The bInit flag is raised while the form fills its own controls, so the handlers don't
''' mistake that filling for user edits.
''' </summary>
Public Class pnlInfEdit

    ''' <summary>
    ''' Parent wizard, kept so ApplyChanges can refresh its tvaInfiltration view after values are
    ''' written back.
    ''' </summary>
    Public myParent As frmTBDWizard

    ''' <summary>
    ''' True only while code is filling the controls itself; each change handler exits early while
    ''' it is set, so filling the form neither sets bChanged nor overwrites the eCIBSE fields.
    ''' </summary>
    Private bInit As Boolean = False
    ''' <summary>
    ''' Set by the user edit handlers, cleared by InitializeForm (when a source set is selected) and
    ''' by ApplyChanges; exposed through Changed so the wizard can tell whether there are unapplied
    ''' edits.
    ''' </summary>
    Private bChanged As Boolean = False

    ''' <summary>
    ''' Nothing means no selection; InitializeForm and ApplyChanges then leave the controls and data
    ''' untouched.
    ''' </summary>
    Private selSourceSet As UKBRData2021.SourceSet
    ''' <summary>
    ''' Starts as an empty collection so Count and For Each work before SetSelection is first
    ''' called; every zone in it shares the single air permeability text box.
    ''' </summary>
    Private selZoneCol As New ObjectModel.Collection(Of UKBRData2021.Zone)

    ''' <summary>
    ''' Working copy of the chosen use type, kept in step with cmbBuildType and read by
    ''' UpdateBuildSize to decide which size list to offer.
    ''' </summary>
    Private eCIBSEBuildType As UKBRData2021.CIBSEBuildingUseType
    ''' <summary>
    ''' Working copy of the chosen size; UpdateBuildSize uses it to preselect a size, and the size
    ''' handler replaces it when the selection changes.
    ''' </summary>
    Private eCIBSEBuildSizeType As UKBRData2021.CIBSEBuildingSizeType

    ''' <summary>
    ''' Stores the owning wizard; the combos stay empty until SetSelection supplies a source set.
    ''' </summary>
    Public Sub New(ByVal par As frmTBDWizard)
        InitializeComponent()

        myParent = par

    End Sub

    Public Property Changed() As Boolean
        Get
            Return bChanged
        End Get
        Set(ByVal value As Boolean)
            bChanged = value
        End Set
    End Property

    ''' <summary>
    ''' Stores the selection by reference, so ApplyChanges later writes into these same zone and
    ''' source set objects, then reloads every control from them.
    ''' </summary>
    Public Sub SetSelection(ss As UKBRData2021.SourceSet, zones As ObjectModel.Collection(Of UKBRData2021.Zone))
        selSourceSet = ss
        selZoneCol = zones
        InitializeForm()
    End Sub

    ''' <summary>
    ''' Rebuilds the size list for the current eCIBSEBuildType and selects the entry matching
    ''' eCIBSEBuildSizeType, or the first entry if none matches. Each use type has its own sizes:
    ''' four for most, six for office. Clearing and setting SelectedIndex fire
    ''' cmbBuildSize_SelectedIndexChanged. With bInit set, that handler returns at once; without it,
    ''' the handler copies the new selection into eCIBSEBuildSizeType.
    ''' </summary>
    Private Sub UpdateBuildSize()
        cmbBuildSize.Items.Clear()

        Dim cItem1, cItem2, cItem3, cItem4, cItem5, cItem6 As ComboItem, i As Integer
        ' Each case supplies the enum value for its entry and the display text from
        ' CIBSEBuildingSizeTypeToString, so ComboItem.EnumValue is what the handlers and
        ' ApplyChanges read back.
        Select Case eCIBSEBuildType
            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Dwelling
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Dwelling_Avg_Area_80_Floors_1, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Dwelling_Avg_Area_80_Floors_1))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Dwelling_Avg_Area_166_Floors_2, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Dwelling_Avg_Area_166_Floors_2))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Dwelling_Avg_Area_369_Floors_3_To_5, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Dwelling_Avg_Area_369_Floors_3_To_5))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Dwelling_Avg_Area_800_Floors_6_To_12, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Dwelling_Avg_Area_800_Floors_6_To_12))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)

            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Institute
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Institute_Avg_Area_250_Floors_1, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Institute_Avg_Area_250_Floors_1))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Institute_Avg_Area_4500_Floors_2_To_4, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Institute_Avg_Area_4500_Floors_2_To_4))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Institute_Avg_Area_7552_Floors_2_To_4, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Institute_Avg_Area_7552_Floors_2_To_4))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Institute_Avg_Area_13300_Floors_5_To_11, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Institute_Avg_Area_13300_Floors_5_To_11))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)
            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Hotel
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Hotel_Avg_Area_489_Floors_2, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Hotel_Avg_Area_489_Floors_2))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Hotel_Avg_Area_3351_Floors_3, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Hotel_Avg_Area_3351_Floors_3))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Hotel_Avg_Area_4584_Floors_4, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Hotel_Avg_Area_4584_Floors_4))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Hotel_Avg_Area_5000_Floors_5, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Residential_Hotel_Avg_Area_5000_Floors_5))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)
            ' Office is the only use type here with six sizes, which is why six ComboItem
            ' variables are declared.
            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Office
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_1293_Floors_1, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_1293_Floors_1))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_804_Floors_2, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_804_Floors_2))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_448_Floors_3_To_5, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_448_Floors_3_To_5))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_391_Floors_6_To_12, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_391_Floors_6_To_12))
                cItem5 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_2000_Floors_13_To_20, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_2000_Floors_13_To_20))
                cItem6 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_5000_Floors_21, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Office_Avg_Area_5000_Floors_21))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)
                cmbBuildSize.Items.Add(cItem5)
                cmbBuildSize.Items.Add(cItem6)
            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Retail_General
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_General_Avg_Area_299_Floors_1, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_General_Avg_Area_299_Floors_1))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_General_Avg_Area_805_Floors_2_To_4, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_General_Avg_Area_805_Floors_2_To_4))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_General_Avg_Area_2464_Floors_5_To_7, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_General_Avg_Area_2464_Floors_5_To_7))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_General_Avg_Area_9170_Floors_8_To_11, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_General_Avg_Area_9170_Floors_8_To_11))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)
            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Retail_FoodStore
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_FoodStore_Avg_Area_746_Floors_1, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_FoodStore_Avg_Area_746_Floors_1))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_FoodStore_Avg_Area_847_Floors_2_To_4, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_FoodStore_Avg_Area_847_Floors_2_To_4))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_FoodStore_Avg_Area_2345_Floors_5, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_FoodStore_Avg_Area_2345_Floors_5))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_FoodStore_Avg_Area_7861_Floors_6, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Retail_FoodStore_Avg_Area_7861_Floors_6))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)
            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Study_Library
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_Library_Avg_Area_1949_Floors_1, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_Library_Avg_Area_1949_Floors_1))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_Library_Avg_Area_4601_Floors_2_To_4, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_Library_Avg_Area_4601_Floors_2_To_4))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_Library_Avg_Area_9860_Floors_5_To_7, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_Library_Avg_Area_9860_Floors_5_To_7))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_Library_Avg_Area_45000_Floors_8, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_Library_Avg_Area_45000_Floors_8))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)
            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Study_LecturePostSchool
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_LecturePostSchool_Avg_Area_1888_Floors_1_To_2, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_LecturePostSchool_Avg_Area_1888_Floors_1_To_2))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_LecturePostSchool_Avg_Area_5169_Floors_3_To_5, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_LecturePostSchool_Avg_Area_5169_Floors_3_To_5))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_LecturePostSchool_Avg_Area_11661_Floors_6_To_12, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_LecturePostSchool_Avg_Area_11661_Floors_6_To_12))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_LecturePostSchool_Avg_Area_1381400_Floors_21, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Study_LecturePostSchool_Avg_Area_1381400_Floors_21))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)
            Case UKBRData2021.CIBSEBuildingUseType.CIBSE_Assembly_Place_Worship
                cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Assembly_Place_Worship_Avg_Area_260_Floors_1, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Assembly_Place_Worship_Avg_Area_260_Floors_1))
                cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Assembly_Place_Worship_Avg_Area_1826_Floors_2_To_4, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Assembly_Place_Worship_Avg_Area_1826_Floors_2_To_4))
                cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Assembly_Place_Worship_Avg_Area_4345_Floors_5_To_7, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Assembly_Place_Worship_Avg_Area_4345_Floors_5_To_7))
                cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Assembly_Place_Worship_Avg_Area_8346_Floors_8, UKBRData2021.Functions.CIBSEBuildingSizeTypeToString(UKBRData2021.CIBSEBuildingSizeType.CIBSE_Assembly_Place_Worship_Avg_Area_8346_Floors_8))
                cmbBuildSize.Items.Add(cItem1)
                cmbBuildSize.Items.Add(cItem2)
                cmbBuildSize.Items.Add(cItem3)
                cmbBuildSize.Items.Add(cItem4)
        End Select

        ' Looks for the stored size among the entries just added. The loop does not stop early,
        ' but each enum value appears at most once per list, so at most one index matches.
        Dim bFoundType As Boolean = False
        For i = 0 To cmbBuildSize.Items.Count - 1
            If CType(cmbBuildSize.Items(i), ComboItem).EnumValue = eCIBSEBuildSizeType Then
                cmbBuildSize.SelectedIndex = i
                bFoundType = True
            End If
        Next i
        ' Used after a use type change, when the stored size belongs to the old type. For example,
        ' switching from Hotel to Office leaves a Hotel size that is not in the Office list, so
        ' the first Office size is selected.
        If Not bFoundType Then cmbBuildSize.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Reloads every control from selSourceSet and selZoneCol with bInit raised, then lowers it;
    ''' with no source set it only toggles bInit and leaves the controls as they were.
    ''' </summary>
    Public Sub InitializeForm()

        bInit = True

        If selSourceSet IsNot Nothing Then
            ' Cleared first because the controls below are about to show the stored values again,
            ' so there is nothing unapplied.
            bChanged = False

            'If selZoneCol.Count = 0 then hide Air Permeability textbox
            If selZoneCol.Count = 0 Then
                txtAirPerm.Visible = False
                lblAirPerm.Visible = False
            Else
                txtAirPerm.Visible = True
                lblAirPerm.Visible = True
            End If

            ' Each zone overwrites the text, so the box ends up showing the last zone's value;
            ' with several zones holding different values, only that one is seen.
            For Each zoneItem In selZoneCol
                txtAirPerm.Text = zoneItem.AirPermeability
            Next

            ' Loaded from the source set so the combo preselection below and UpdateBuildSize start
            ' from the stored values, not from an earlier edit.
            eCIBSEBuildType = selSourceSet.CIBSEBuildingType
            eCIBSEBuildSizeType = selSourceSet.CIBSEBuildingSize

            ' The use type list is rebuilt on every call in a fixed order of nine entries; each
            ' item carries the enum value plus its display text from CIBSEBuildingUseTypeToString.
            Dim cItem1, cItem2, cItem3, cItem4, cItem5, cItem6, cItem7, cItem8, cItem9 As ComboItem
            cmbBuildType.Items.Clear()
            cItem1 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Dwelling, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Dwelling))
            cItem2 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Institute, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Institute))
            cItem3 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Hotel, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Residential_Hotel))
            cItem4 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Office, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Office))
            cItem5 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Retail_General, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Retail_General))
            cItem6 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Retail_FoodStore, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Retail_FoodStore))
            cItem7 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Study_Library, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Study_Library))
            cItem8 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Study_LecturePostSchool, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Study_LecturePostSchool))
            cItem9 = New ComboItem(UKBRData2021.CIBSEBuildingUseType.CIBSE_Assembly_Place_Worship, UKBRData2021.Functions.CIBSEBuildingUseTypeToString(UKBRData2021.CIBSEBuildingUseType.CIBSE_Assembly_Place_Worship))


            cmbBuildType.Items.Add(cItem1)
            cmbBuildType.Items.Add(cItem2)
            cmbBuildType.Items.Add(cItem3)
            cmbBuildType.Items.Add(cItem4)
            cmbBuildType.Items.Add(cItem5)
            cmbBuildType.Items.Add(cItem6)
            cmbBuildType.Items.Add(cItem7)
            cmbBuildType.Items.Add(cItem8)
            cmbBuildType.Items.Add(cItem9)


            ' Selects the stored use type; if it is not among the nine entries, the combo is left
            ' with no selection after the Clear above.
            For i As Integer = 0 To cmbBuildType.Items.Count - 1
                If CType(cmbBuildType.Items(i), ComboItem).EnumValue = eCIBSEBuildType Then cmbBuildType.SelectedIndex = i
            Next i

            ' Still inside the bInit section, so the size selection made there does not mark the
            ' panel as changed.
            UpdateBuildSize()
        End If

        ' Lowered only after all controls are filled, so the user's next edit is the first one
        ' that counts.
        bInit = False

    End Sub

    ''' <summary>
    ''' Takes the new use type and rebuilds the size list with bInit False. The size handler
    ''' therefore fires and takes the first size of the new type, or the same size if it is still
    ''' offered.
    ''' </summary>
    Private Sub cmbBuildType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBuildType.SelectedIndexChanged
        If bInit Then Exit Sub
        Dim cItem As ComboItem = cmbBuildType.SelectedItem
        ' SelectedItem is typed Object; assigning it to a ComboItem variable relies on every entry
        ' having been added as a ComboItem.
        eCIBSEBuildType = cItem.EnumValue
        UpdateBuildSize()
        bChanged = True
    End Sub

    ''' <summary>
    ''' Copies the chosen size into the working field; ignored while the form fills itself.
    ''' </summary>
    Private Sub cmbBuildSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBuildSize.SelectedIndexChanged
        If bInit Then Exit Sub
        Dim cItem As ComboItem = cmbBuildSize.SelectedItem
        eCIBSEBuildSizeType = cItem.EnumValue
        bChanged = True
    End Sub

    ''' <summary>
    ''' Throws away unapplied edits by reloading everything from the stored selection through
    ''' SetSelection, which also clears bChanged when a source set exists.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        SetSelection(selSourceSet, selZoneCol)
        If selSourceSet Is Nothing Then Return

        ' Rewrites the text box under bInit, so txtAirPerm_TextChanged does not set bChanged
        ' again; as in InitializeForm, the last zone's value is the one left showing.
        bInit = True
        For Each z As UKBRData2021.Zone In selZoneCol
            txtAirPerm.Text = z.AirPermeability
        Next
        bInit = False

        ' Sets the working fields to the stored values, the same values InitializeForm has just
        ' loaded.
        eCIBSEBuildType = selSourceSet.CIBSEBuildingType
        eCIBSEBuildSizeType = selSourceSet.CIBSEBuildingSize
    End Sub

    ''' <summary>
    ''' Applies the edits and reports an InvalidCastException, which arises when the text cannot be
    ''' converted for AirPermeability. The exception stops ApplyChanges before the combo values are
    ''' written and before bChanged is cleared, so the panel still counts as changed.
    ''' </summary>
    Private Sub btnChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChanges.Click
        Try
            ApplyChanges()
        Catch ex As InvalidCastException
            MessageBox.Show("Air permeability must be a number.")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the edits back into the objects passed to SetSelection. Zones take the text box value
    ''' first, then the source set takes the two combo selections, then the parent's tree view is
    ''' refreshed. A failure part way through keeps whatever was already written.
    ''' </summary>
    Public Sub ApplyChanges()
        If selSourceSet IsNot Nothing Then

            For Each z As UKBRData2021.Zone In selZoneCol
                ' Every zone gets the same value from the one text box, whatever value each held
                ' before.
                z.AirPermeability = txtAirPerm.Text
            Next


            Dim cItem1 As ComboItem = cmbBuildType.SelectedItem
            ' Reads the enum value carried by the selected ComboItem rather than the index, so the
            ' order of entries in the list does not matter.
            selSourceSet.CIBSEBuildingType = cItem1.EnumValue

            Dim cItem2 As ComboItem = cmbBuildSize.SelectedItem
            selSourceSet.CIBSEBuildingSize = cItem2.EnumValue
            ' Refreshes the wizard's infiltration tree view so it shows the values just stored.
            myParent.tvaInfiltration.Refresh()
        End If

        ' Cleared even when no source set is selected, so Changed reads False after any call that
        ' reaches this line.
        bChanged = False
    End Sub

    ''' <summary>
    ''' Typing marks the panel as changed; text set during InitializeForm or Refresh is ignored
    ''' because bInit is raised then.
    ''' </summary>
    Private Sub txtAirPerm_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAirPerm.TextChanged
        If bInit Then Exit Sub
        bChanged = True
    End Sub


End Class
