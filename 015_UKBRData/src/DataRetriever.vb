''' <summary>
''' Provides an abstract layer between the core files and the GUI.
''' This class should contain all the functions needed to return data for BREL, EPCs etc to present on GUI.
''' Or edit this existing data if needed (Maybe)
''' </summary>
Public Class DataRetriever
    ''' <summary>
    ''' The project every property reads from: its BRUKLData, EPCData and myProject. The constructor
    ''' sets it and nothing checks it for Nothing, so any getter throws NullReferenceException if
    ''' the class was built with Nothing.
    ''' </summary>
    Dim proj As Project

    Public Sub New(ByVal _proj As Project)
        proj = _proj
    End Sub

#Region "General cases"
    Public ReadOnly Property BuildingName As String
        Get
            Return proj.BRUKLData.General.P_Name
        End Get
    End Property

    Public ReadOnly Property BuildingAddress As String
        Get
            Return proj.BRUKLData.General.B_Address
        End Get
    End Property

    Public ReadOnly Property BuildingCity As String
        Get
            Return proj.BRUKLData.General.B_CITY
        End Get
    End Property

    Public ReadOnly Property BuildingPostcode As String
        Get
            Return proj.BRUKLData.General.B_POSTCODE
        End Get
    End Property

    Public ReadOnly Property BuildingType As String
        Get
            ' The stored building type is turned into display text by the General object's own
            ' B_TypeToString, not by a local mapping.
            Return proj.BRUKLData.General.B_TypeToString(proj.BRUKLData.General.B_Type)
        End Get
    End Property

    Public ReadOnly Property BuildingStage As String
        Get
            ' Only the two known stage values get text. Any other value returns the string "ERROR"
            ' instead of throwing, so the GUI shows ERROR rather than failing.
            Select Case proj.BRUKLData.Compliance.eBR_STAGE
                Case brStageType.AsDesigned
                    Return "As Designed"
                Case brStageType.AsBuilt
                    Return "As Built"
                Case Else
                    Return "ERROR"
            End Select
        End Get
    End Property

    Public ReadOnly Property BuildingCategory As String
        Get
            ' Three categories get text and every other value gives "ERROR". Adding a category to
            ' the enumeration needs a new Case here as well.
            Select Case proj.BRUKLData.Compliance.eBR_S6_BTYPE
                Case BuildingCategoryType.Extensions
                    Return "Extensions"
                Case BuildingCategoryType.Other
                    Return "Other"
                Case BuildingCategoryType.ShellFitOut
                    Return "Shell / Fit Out"
                Case Else
                    Return "ERROR"
            End Select
        End Get
    End Property

    Public ReadOnly Property CertifierName As String
        Get
            Return proj.BRUKLData.General.C_NAME
        End Get
    End Property

    Public ReadOnly Property CertifierEmployer As String
        Get
            ' Unlike the other certifier fields, the employer comes from EPCData rather than
            ' BRUKLData, so it depends on EPC data being loaded.
            Return proj.EPCData.GENERAL.C_EMP_TRAD_NAME
        End Get
    End Property

    Public ReadOnly Property CertifierPhone As String
        Get
            Return proj.BRUKLData.General.C_TELEPHONE
        End Get
    End Property

    Public ReadOnly Property CertifierAddress As String
        Get
            Return proj.BRUKLData.General.C_ADDRESS
        End Get
    End Property

    Public ReadOnly Property CertifierCity As String
        Get
            Return proj.BRUKLData.General.C_CITY
        End Get
    End Property

    Public ReadOnly Property CertifierPostcode As String
        Get
            Return proj.BRUKLData.General.C_POSTCODE
        End Get
    End Property

    Public ReadOnly Property AccreditedConstructions As String
        Get
            ' BoolString maps True to "Yes" and False to "No", so the GUI never sees raw True or
            ' False text.
            Return BoolString(proj.BRUKLData.Check2.ACCRED_CONST)
        End Get
    End Property

    Public ReadOnly Property PermCompliance As String
        Get
            Return BoolString(proj.BRUKLData.Check2.Q50_INF_CHECK)
        End Get
    End Property

    Public ReadOnly Property LightMetering As String
        Get
            Return BoolString(proj.BRUKLData.Check2.LIGHT_METERING)
        End Get
    End Property

    Public ReadOnly Property ElecPowerFactor As String
        Get
            ' The stored power factor is formatted by the Check2 object's own
            ' ELEC_POWER_FACTORToString.
            Return proj.BRUKLData.Check2.ELEC_POWER_FACTORToString(proj.BRUKLData.Check2.ELEC_POWER_FACTOR)
        End Get
    End Property

    Public ReadOnly Property ModularPortable As String
        Get
            Return BoolString(proj.BRUKLData.Compliance.MODULAR_PORTABLE)
        End Get
    End Property

    Public ReadOnly Property ModularYears As String
        Get
            ' The years value is only converted when the building is marked modular or portable.
            ' For example, MODULAR_PORTABLE = False gives "N/A" whatever MODULAR_YEARS holds.
            If proj.BRUKLData.Compliance.MODULAR_PORTABLE = False Then
                Return "N/A"
            Else
                Return proj.BRUKLData.Compliance.MODULAR_YEARSToString(proj.BRUKLData.Compliance.MODULAR_YEARS)
            End If
        End Get
    End Property

    Public ReadOnly Property ModularManufacture As String
        Get
            ' Uses the same gate as ModularYears: a non-modular building gives "N/A" without
            ' calling MODULAR_ADL2_T3ToString.
            If proj.BRUKLData.Compliance.MODULAR_PORTABLE = False Then
                Return "N/A"
            Else
                Return proj.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(proj.BRUKLData.Compliance.MODULAR_ADL2_T3)
            End If
        End Get
    End Property

    'Convenience function to return a  sensible yes or no string from a boolean
    Private Function BoolString(ByVal b As Boolean) As String
        If b = True Then
            Return "Yes"
        Else
            Return "No"
        End If
    End Function

    Public ReadOnly Property NCMVersion As String
        Get
            ' NCM version and country come from myProject.Building and go through the shared
            ' Functions helpers, not through BRUKLData.
            Return Functions.NCMVersionToString(proj.myProject.Building.NCMVersion)
        End Get
    End Property

    Public ReadOnly Property Country As String
        Get
            Return Functions.CountryToString(proj.myProject.Building.Country)
        End Get
    End Property
#End Region
End Class
