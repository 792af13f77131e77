Imports <xmlns="http://www.alrirex.com">
Imports Xunit

''' <summary>
''' The XML namespace import puts every XML literal below into the library's namespace, so ReadXML
''' finds its elements without a prefix.
''' </summary>
Public Class VehicleReadingTests

    ''' <summary>
    ''' Wraps the given loads element in a vehicle named V and reads it, so each test controls only
    ''' the loads.
    ''' </summary>
    Private Shared Function ReadVehicle(loads As XElement) As Vehicle
        Dim vehicle = New Vehicle()
        vehicle.ReadXML(<vehicle name="V"><%= loads %></vehicle>)
        Return vehicle
    End Function

    <Fact>
    Public Sub Loads_EachKindAndEachFloatingChildIsOneLoadInDocumentOrderAndUnknownElementsAreNone()
        ' Mixes every load kind with one unknown element, futureLoad, and a floatingAxleLoads
        ' element that has two children.
        Dim vehicle = ReadVehicle(
            <loads axleFactor="2" horizontalLoadOnly="true">
                <leading><uniform widthType="Lane">5</uniform></leading>
                <fixedLength minDistance="4"><axle widthType="TwoPoints" width="1.8">100</axle></fixedLength>
                <futureLoad/>
                <variableLength minDistance="4" maxDistance="9"><axle>50</axle></variableLength>
                <floatingAxleLoads doubleLaneMomentNegativeSpan="true">
                    <laneMoments widthType="OnePoint">80</laneMoments>
                    <otherResponses width="3">120</otherResponses>
                </floatingAxleLoads>
                <trailing><uniform>7</uniform></trailing>
            </loads>)

        ' Six loads in document order. floatingAxleLoads yields two, laneMoments as
        ' FloatingAxleMoments and otherResponses as FloatingAxleOther, while futureLoad yields
        ' none.
        Assert.Equal({VehicleLoadType.LeadingLoad, VehicleLoadType.FixedLength, VehicleLoadType.VariableLength,
                      VehicleLoadType.FloatingAxleMoments, VehicleLoadType.FloatingAxleOther, VehicleLoadType.TrailingLoad},
                     vehicle.Loads.Select(Function(l) l.LengthType))
        ' axleFactor="2" sets the axle scale. No uniform factor is given, so it stays 1.
        Assert.Equal({2.0, 1}, {vehicle.AxleLoadScaleFactor, vehicle.UniformLoadScaleFactor})
        Assert.True(vehicle.HorizontalLoadOnly)
        Assert.True(vehicle.DoubleFloatingLoadLaneMomentForNegativeSpan)
        Dim leading = vehicle.Loads(0)
        Assert.Equal(VehicleUniformLoadWidthType.Lane, leading.UniformWidthType)
        ' The leading element has no axle child, yet its axle width type reads FixedWidthLine and
        ' its axle load 0.
        Assert.Equal(VehicleAxleLoadWidthType.FixedWidthLine, leading.AxleWidthType)
        Assert.Equal({5.0, 0}, {leading.UniformLoad, leading.AxleLoad})
        Dim fixedLength = vehicle.Loads(1)
        Assert.Equal(VehicleAxleLoadWidthType.TwoPoints, fixedLength.AxleWidthType)
        ' The attributes supply minDistance 4 and width 1.8, and the axle's text supplies the load
        ' of 100.
        Assert.Equal({4.0, 1.8, 100}, {fixedLength.MinDistance, fixedLength.AxleWidth, fixedLength.AxleLoad})
        Assert.Equal(9, vehicle.Loads(2).MaxDistance)
        ' laneMoments carries 80. otherResponses carries 120, and its width attribute of 3 becomes
        ' the axle width.
        Assert.Equal({80.0, 120, 3}, {vehicle.Loads(3).AxleLoad, vehicle.Loads(4).AxleLoad, vehicle.Loads(4).AxleWidth})
        Assert.Equal(7, vehicle.Loads(5).UniformLoad)
    End Sub

    <Fact>
    Public Sub Loads_EffectElementsSwitchTheirEffectsOn()
        ' These effect elements add no loads. Their presence alone turns each effect on.
        Dim vehicle = ReadVehicle(
            <loads>
                <superelevationEffects/>
                <centrifugalLoads considerOverturning="false">
                    <loadData><length>50</length></loadData>
                    <uniformLoadFactor>0.3</uniformLoadFactor>
                </centrifugalLoads>
                <brakingAccelLoads>
                    <axleLoadSet1Factor>0.25</axleLoadSet1Factor>
                    <uniformLoadSkewFactor>0.1</uniformLoadSkewFactor>
                </brakingAccelLoads>
                <nosingLoad>6</nosingLoad>
            </loads>)
        ' Gives velocity instead of length, and omits considerOverturning and every other effect
        ' element.
        Dim byVelocity = ReadVehicle(<loads><centrifugalLoads><loadData><velocity>80</velocity></loadData></centrifugalLoads></loads>)

        Assert.Empty(vehicle.Loads)
        Assert.True(vehicle.AdjustForSuperelevation)
        ' An empty superelevationEffects element gives an axle factor of 1 and a uniform factor of
        ' 0.
        Assert.Equal({1.0, 0}, {vehicle.SuperelevationAxleLoadFactor, vehicle.SuperelevationUniformLoadFactor})
        Assert.True(vehicle.ConsiderCentrifugal)
        ' A length child in loadData selects the Length scale option.
        Assert.Equal(VehicleCentrifugalScaleType.Length, vehicle.CentrifugalScaleOption)
        ' The length of 50 becomes the scale value. The axle factor is absent and stays 1, and
        ' uniformLoadFactor supplies 0.3.
        Assert.Equal({50.0, 1, 0.3}, {vehicle.CentrifugalScaleValue, vehicle.CentrifugalAxleLoadFactor, vehicle.CentrifugalUniformLoadFactor})
        Assert.False(vehicle.CentrifugalOverturning)
        Assert.True(vehicle.ConsiderBrakingAccel)
        ' Set 1 is on because axleLoadSet1Factor is present, and skew is on because
        ' uniformLoadSkewFactor is. Set 2, with no element, stays off.
        Assert.Equal({True, False, True}, {vehicle.Braking1LoadFactors, vehicle.Braking2LoadFactors, vehicle.BrakingSkewLoadFactors})
        ' Factors that are not named in the file read as 0.
        Assert.Equal({0.25, 0, 0, 0.1}, {vehicle.Braking1AxleLoadFactor, vehicle.Braking1UniformLoadFactor, vehicle.BrakingSkewAxleLoadFactor, vehicle.BrakingSkewUniformLoadFactor})
        Assert.Equal(6, vehicle.NosingLoad)

        ' A velocity child selects Velocity2OverG, and its text of 80 becomes the scale value.
        Assert.Equal(VehicleCentrifugalScaleType.Velocity2OverG, byVelocity.CentrifugalScaleOption)
        Assert.Equal(80, byVelocity.CentrifugalScaleValue)
        ' With no considerOverturning attribute, overturning defaults to True.
        Assert.True(byVelocity.CentrifugalOverturning)
        Assert.False(byVelocity.AdjustForSuperelevation)
        Assert.False(byVelocity.ConsiderBrakingAccel)
    End Sub

    <Fact>
    Public Sub Settings_UnlistedNamesFallBack()
        Dim settings = New VehicleSettings()
        ' The same settings object is read twice, which shows whether a name that does not match
        ' keeps the earlier value or replaces it.
        Dim read = Sub(designType As String, axle As String, uniform As String)
                       settings.ReadXML(<settings><designType><%= designType %></designType>
                                            <lengthEffects><axle><%= axle %></axle><uniform><%= uniform %></uniform></lengthEffects>
                                        </settings>)
                   End Sub

        ' The display text, with its spaces, hyphen and slash, maps to the member.
        read("Euro Load Model 1 Frequent", "JTG-D62", "BD 37/01")
        Assert.Equal(VehicleDesignType.EuroLoadModel1Frequent, settings.DesignType)
        Assert.Equal(VehicleAxleLengthEffectType.JTGD62, settings.AxleLengthEffect)
        Assert.Equal(VehicleUniformLengthEffectType.BD3701, settings.UniformLengthEffect)

        ' Names match exactly, with case: anything else falls back rather than keeping the value.
        read("euro load model 1 frequent", "JTGD62", "User ")
        ' Even the bare member name JTGD62 is refused, as is "User " with its trailing space. Each
        ' falls back to the first member, overwriting the values read just before.
        Assert.Equal(VehicleDesignType.VehicleLive, settings.DesignType)
        Assert.Equal(VehicleAxleLengthEffectType.None, settings.AxleLengthEffect)
        Assert.Equal(VehicleUniformLengthEffectType.None, settings.UniformLengthEffect)

        ' A widthType matches its member ignoring case; an unknown one falls back to Zero or OnePoint.
        Dim vehicle = ReadVehicle(
            <loads>
                <fixedLength><uniform widthType="lane">1</uniform><axle widthType="Wide">2</axle></fixedLength>
                <fixedLength><uniform widthType="Wide">1</uniform><axle widthType="fourPoints">2</axle></fixedLength>
            </loads>)
        ' "lane" matches Lane despite its case, while "Wide" falls back to Zero.
        Assert.Equal({VehicleUniformLoadWidthType.Lane, VehicleUniformLoadWidthType.Zero}, vehicle.Loads.Select(Function(l) l.UniformWidthType))
        ' "Wide" falls back to OnePoint, and "fourPoints" matches FourPoints.
        Assert.Equal({VehicleAxleLoadWidthType.OnePoint, VehicleAxleLoadWidthType.FourPoints}, vehicle.Loads.Select(Function(l) l.AxleWidthType))
    End Sub

    <Fact>
    Public Sub Settings_LengthEffectTablesPairRowByRow()
        Dim settings = New VehicleSettings()
        ' Axle rows pair a spanLength with a scaleFactor. Uniform rows pair a loadedLength with a
        ' scaleFactor.
        settings.ReadXML(
            <settings>
                <lengthEffects>
                    <axle>User</axle>
                    <axleData>
                        <row><spanLength>10</spanLength><scaleFactor>1.3</scaleFactor></row>
                        <row><spanLength>30</spanLength><scaleFactor>1.1</scaleFactor></row>
                    </axleData>
                    <uniformData><row><loadedLength>20</loadedLength><scaleFactor>0.9</scaleFactor></row></uniformData>
                </lengthEffects>
            </settings>)

        Assert.Equal(VehicleAxleLengthEffectType.User, settings.AxleLengthEffect)
        ' Two rows become two parallel arrays, kept in row order.
        Assert.Equal({10.0, 30}, settings.AxleLengthEffectSpanLengths)
        Assert.Equal({1.3, 1.1}, settings.AxleLengthEffectScaleFactors)
        ' The uniform table is kept though its effect stays None.
        Assert.Equal(VehicleUniformLengthEffectType.None, settings.UniformLengthEffect)
        Assert.Equal({20.0}, settings.UniformLengthEffectLoadedLength)
        Assert.Equal({0.9}, settings.UniformLengthEffectScaleFactor)
    End Sub

End Class
