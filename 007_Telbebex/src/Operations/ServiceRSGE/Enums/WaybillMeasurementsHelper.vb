' Supplies translated names for waybill measurement units, both as a plain string array for lists
' and as an enum-keyed dictionary, and resolves a numeric unit code to its name through that
' dictionary. Every name is fetched from the resource dictionary at call time, so the results
' follow the current language.
Namespace Operations.ServiceRSGE.Enums

	Friend NotInheritable Class WaybillMeasurementsHelper

        ''' <summary>
        ''' Fourteen names in a fixed order; litre comes before gram here, while
        ''' GetWaybillMeasurements adds gram before liter, so a position in this array is not the
        ''' same as a position in the dictionary.
        ''' </summary>
        Public Shared Function GetTranslatedMeasurements() As String()
            Return New String() {Resources.Dictionary.GetResource("strMeasureNumber"), _
                Resources.Dictionary.GetResource("strMeasureKg"), _
                Resources.Dictionary.GetResource("strMeasureLitre"), _
                Resources.Dictionary.GetResource("strMeasureGram"), _
                Resources.Dictionary.GetResource("strMeasureTon"), _
                Resources.Dictionary.GetResource("strMeasureCentimeter"), _
                Resources.Dictionary.GetResource("strMeasureMeter"), _
                Resources.Dictionary.GetResource("strMeasureKilometer"), _
                Resources.Dictionary.GetResource("strMeasureSquareMeter"), _
                Resources.Dictionary.GetResource("strMeasureSquareCentimeter"), _
                Resources.Dictionary.GetResource("strMeasureCubicMeter"), _
                Resources.Dictionary.GetResource("strMeasureMilliliter"), _
                Resources.Dictionary.GetResource("strMeasurePack"), _
                Resources.Dictionary.GetResource("strMeasureOther")}
        End Function

        ''' <summary>
        ''' Builds a new dictionary on every call, so a caller can change the result without
        ''' affecting other callers, and each call re-reads the resources.
        ''' </summary>
        Friend Shared Function GetWaybillMeasurements() As Dictionary(Of WaybillMeasurements, String)
            Dim MeasurementTypes As New Dictionary(Of WaybillMeasurements, String)

            With MeasurementTypes
                .Add(WaybillMeasurements.Item, Resources.Dictionary.GetResource("strMeasureNumber"))
                .Add(WaybillMeasurements.Kg, Resources.Dictionary.GetResource("strMeasureKg"))
                .Add(WaybillMeasurements.Gram, Resources.Dictionary.GetResource("strMeasureGram"))
                .Add(WaybillMeasurements.Liter, Resources.Dictionary.GetResource("strMeasureLitre"))
                .Add(WaybillMeasurements.Ton, Resources.Dictionary.GetResource("strMeasureTon"))
                .Add(WaybillMeasurements.Centimeter, Resources.Dictionary.GetResource("strMeasureCentimeter"))
                .Add(WaybillMeasurements.Meter, Resources.Dictionary.GetResource("strMeasureMeter"))
                .Add(WaybillMeasurements.Kilometer, Resources.Dictionary.GetResource("strMeasureKilometer"))
                .Add(WaybillMeasurements.SquareMeter, Resources.Dictionary.GetResource("strMeasureSquareMeter"))
                .Add(WaybillMeasurements.SquareCentimeter, Resources.Dictionary.GetResource("strMeasureSquareCentimeter"))
                .Add(WaybillMeasurements.CubicMeter, Resources.Dictionary.GetResource("strMeasureCubicMeter"))
                .Add(WaybillMeasurements.Milliliter, Resources.Dictionary.GetResource("strMeasureMilliliter"))
                .Add(WaybillMeasurements.Pack, Resources.Dictionary.GetResource("strMeasurePack"))
                .Add(WaybillMeasurements.Other, Resources.Dictionary.GetResource("strMeasureOther"))
            End With

            Return MeasurementTypes
        End Function

        ''' <summary>
        ''' Gets measurement name by unique code.
        ''' </summary>
        Friend Shared Function GetMeasurementNameByCode(ByVal unitId As Integer) As String
            ' The code is checked against the enum's defined members before the lookup, so a code
            ' that is not a member throws ArgumentOutOfRangeException instead of returning a name.
            If Not [Enum].IsDefined(GetType(WaybillMeasurements), unitId) Then
                Throw New ArgumentOutOfRangeException("unitId", "Value of the parameter is not belong to the range of enum values.")
            End If

            Dim measurementName As String = String.Empty
            ' TryGetValue overwrites measurementName; if a defined member had no entry, the result
            ' would be Nothing rather than String.Empty.
            GetWaybillMeasurements().TryGetValue(CType(unitId, WaybillMeasurements), measurementName)

            Return measurementName
        End Function

	End Class

End Namespace
