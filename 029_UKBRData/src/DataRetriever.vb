' Presents a project's building, certifier, compliance-check and calculation settings as display
' strings. Each property reads from the held Project at the moment it is accessed. Most values
' come from proj.BRUKLData, the certifier employer comes from proj.EPCData, and the NCM version,
' country and weather file come from proj.myProject.Building. Enum and boolean values become fixed
' text: an unrecognised stage or category gives "ERROR", flags give "Yes" or "No", and the modular
' details give "N/A" when the building is not modular.
Option Explicit On
Option Strict On

Public Class DataRetriever
    ''' <summary>
    ''' The only state. No property caches a value; each one dereferences proj on every read. A
    ''' change made to the project after construction therefore shows up on the next read.
    ''' </summary>
    Private proj As Project
    Public Sub New(ByVal _proj As Project)
        proj = _proj
    End Sub

    Public ReadOnly Property BuildingName() As String
        Get
            Return proj.BRUKLData.General.P_Name
        End Get
    End Property
    Public ReadOnly Property BuildingAddress() As String
        Get
            Return proj.BRUKLData.General.B_Address
        End Get
    End Property
    Public ReadOnly Property BuildingCity() As String
        Get
            Return proj.BRUKLData.General.B_CITY
        End Get
    End Property
    Public ReadOnly Property BuildingPostcode() As String
        Get
            Return proj.BRUKLData.General.B_POSTCODE
        End Get
    End Property
    Public ReadOnly Property BuildingType() As String
        Get
            ' The stored type value is turned into text by the General object's own formatter, not
            ' by a local Select, so the wording is whatever that formatter produces.
            Return proj.BRUKLData.General.B_TypeToString(proj.BRUKLData.General.B_Type)
        End Get
    End Property
    Public ReadOnly Property BuildingStage() As String
        Get
            ' Only the two known stage values map to text. Any other value, such as an unset or
            ' newly added enum member, returns "ERROR" instead of throwing.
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
    Public ReadOnly Property BuildingCategory() As String
        Get
            ' Three categories are recognised. Any other enum value falls through to "ERROR", just
            ' as BuildingStage does.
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
    Public ReadOnly Property CertifierName() As String
        Get
            Return proj.BRUKLData.General.C_NAME
        End Get
    End Property
    Public ReadOnly Property CertifierEmployer() As String
        Get
            ' This certifier field is the only one taken from EPCData.GENERAL. The name, phone and
            ' address fields all come from BRUKLData.General.
            Return proj.EPCData.GENERAL.C_EMP_TRAD_NAME
        End Get
    End Property
    Public ReadOnly Property CertifierPhone() As String
        Get
            Return proj.BRUKLData.General.C_TELEPHONE
        End Get
    End Property
    Public ReadOnly Property CertifierAddress() As String
        Get
            Return proj.BRUKLData.General.C_ADDRESS
        End Get
    End Property
    Public ReadOnly Property CertifierCity() As String
        Get
            Return proj.BRUKLData.General.C_CITY
        End Get
    End Property
    Public ReadOnly Property CertifierPostcode() As String
        Get
            Return proj.BRUKLData.General.C_POSTCODE
        End Get
    End Property

    Public ReadOnly Property AccreditedConstructions() As String
        Get
            ' Stored booleans for the Check2 items are shown through BoolString, so they always
            ' read as "Yes" or "No", never "True" or "False".
            Return BoolString(proj.BRUKLData.Check2.ACCRED_CONST)
        End Get
    End Property
    Public ReadOnly Property PermCompliance() As String
        Get
            Return BoolString(proj.BRUKLData.Check2.Q50_INF_CHECK)
        End Get
    End Property
    Public ReadOnly Property LightMetering() As String
        Get
            Return BoolString(proj.BRUKLData.Check2.LIGHT_METERING)
        End Get
    End Property
    Public ReadOnly Property ElecPowerFactor() As String
        Get
            ' The enum value is formatted by Check2's own ToString helper, in the same way as
            ' BuildingType.
            Return proj.BRUKLData.Check2.ELEC_POWER_FACTORToString(proj.BRUKLData.Check2.ELEC_POWER_FACTOR)
        End Get
    End Property

    Public ReadOnly Property ModularPortable() As String
        Get
            Return BoolString(proj.BRUKLData.Compliance.MODULAR_PORTABLE)
        End Get
    End Property
    Public ReadOnly Property ModularYears() As String
        Get
            ' The year text only means something for a modular building. When MODULAR_PORTABLE is
            ' False, this returns "N/A" even if MODULAR_YEARS still holds an earlier value.
            If proj.BRUKLData.Compliance.MODULAR_PORTABLE = False Then
                Return "N/A"
            Else
                Return proj.BRUKLData.Compliance.MODULAR_YEARSToString(proj.BRUKLData.Compliance.MODULAR_YEARS)
            End If

        End Get
    End Property
    Public ReadOnly Property ModularManufacture() As String
        Get
            ' Same guard as ModularYears: with the modular flag off, the stored ADL2 T3 value is
            ' hidden behind "N/A".
            If proj.BRUKLData.Compliance.MODULAR_PORTABLE = False Then
                Return "N/A"
            Else
                Return proj.BRUKLData.Compliance.MODULAR_ADL2_T3ToString(proj.BRUKLData.Compliance.MODULAR_ADL2_T3)
            End If

        End Get
    End Property
    ''' <summary>
    ''' Maps True to "Yes" and False to "No"; used by every boolean property here.
    ''' </summary>
    Private Function BoolString(ByVal b As Boolean) As String
        If b = True Then
            Return "Yes"
        Else
            Return "No"
        End If
    End Function
    Public ReadOnly Property NCMVersion() As String
        Get
            ' NCMVersion, Country and WeatherFile read the calculation settings from
            ' proj.myProject.Building. Each is converted by a shared routine in Functions.
            Return Functions.NCMVersionToString(proj.myProject.Building.NCMVersion)
        End Get
    End Property
    Public ReadOnly Property Country() As String
        Get
            Return Functions.CountryToString(proj.myProject.Building.Country)
        End Get
    End Property
    Public ReadOnly Property WeatherFile() As String
        Get
            Return Functions.WeatherFileEnumToBRUKLString(proj.myProject.Building.WeatherFile)
        End Get
    End Property

End Class
