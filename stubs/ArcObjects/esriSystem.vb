' Stands in for the ArcObjects licence server (ESRI.ArcGIS.esriSystem): AoInitialize answers the
' licence questions that the form asks, and always refuses.
Namespace Global.ESRI.ArcGIS.esriSystem

    Public Enum esriLicenseStatus
        esriLicenseAvailable
        esriLicenseUnavailable
        esriLicenseFailure
        esriLicenseCheckedOut
    End Enum

    Public Enum esriLicenseProductCode
        esriLicenseProductCodeAdvanced
    End Enum

    Public Enum esriLicenseExtensionCode
        esriLicenseExtensionCodeSpatialAnalyst
    End Enum

    Public Interface IAoInitialize
        Function IsProductCodeAvailable(ByVal ProductCode As esriLicenseProductCode) As esriLicenseStatus
        Function IsExtensionCodeAvailable(ByVal ProductCode As esriLicenseProductCode, ByVal ExtensionCode As esriLicenseExtensionCode) As esriLicenseStatus
        Function Initialize(ByVal ProductCode As esriLicenseProductCode) As esriLicenseStatus
        Function CheckOutExtension(ByVal ExtensionCode As esriLicenseExtensionCode) As esriLicenseStatus
    End Interface

    ''' <summary>No licence server is reachable here, so every request is refused.</summary>
    Public Class AoInitialize
        Implements IAoInitialize

        Public Function IsProductCodeAvailable(ByVal ProductCode As esriLicenseProductCode) As esriLicenseStatus Implements IAoInitialize.IsProductCodeAvailable
            Return esriLicenseStatus.esriLicenseUnavailable
        End Function

        Public Function IsExtensionCodeAvailable(ByVal ProductCode As esriLicenseProductCode, ByVal ExtensionCode As esriLicenseExtensionCode) As esriLicenseStatus Implements IAoInitialize.IsExtensionCodeAvailable
            Return esriLicenseStatus.esriLicenseUnavailable
        End Function

        ''' <summary>
        ''' Initialize never reports esriLicenseCheckedOut here; in ArcObjects, Initialize gives
        ''' that status once the product licence has been taken.
        ''' </summary>
        Public Function Initialize(ByVal ProductCode As esriLicenseProductCode) As esriLicenseStatus Implements IAoInitialize.Initialize
            Return esriLicenseStatus.esriLicenseUnavailable
        End Function

        Public Function CheckOutExtension(ByVal ExtensionCode As esriLicenseExtensionCode) As esriLicenseStatus Implements IAoInitialize.CheckOutExtension
            Return esriLicenseStatus.esriLicenseUnavailable
        End Function
    End Class

End Namespace
