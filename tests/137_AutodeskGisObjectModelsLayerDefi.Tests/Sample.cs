/// <summary>
/// Holds three layer definitions as XML text: a vector layer, a raster grid layer and a drawing
/// layer, each as the single child of a LayerDefinition root. The strings are joined from constant
/// pieces with no XML declaration, no namespaces and no whitespace between elements, so the
/// expected text is exact down to each character. That includes the escaped &amp;gt; and &amp;lt;
/// in filters, number forms such as 0.0 and 2.0, empty elements such as LegendLabel, and quoted
/// alignment values. Any edit to element order or spelling changes what text a test expects.
/// </summary>
static class Sample
{
    // A vector layer using each feature type style, written in the order and form the model writes.
    public const string Vector =
"<LayerDefinition><VectorLayerDefinition>" +
"<ResourceId>Library://Samples/Parcels.FeatureSource</ResourceId><Opacity>0.5</Opacity>" +
"<Watermarks><Watermark><Name>Draft</Name><ResourceId>Library://Draft.WatermarkDefinition</ResourceId><Usage>Viewer</Usage>" +
 "<AppearanceOverride><Transparency>20</Transparency></AppearanceOverride><PositionOverride><XYPosition><XPosition><Offset>1</Offset><Unit>Millimeters</Unit><Alignment>Left</Alignment></XPosition>" +
 "<YPosition><Offset>2</Offset><Unit>Millimeters</Unit><Alignment>Center</Alignment></YPosition></XYPosition></PositionOverride></Watermark></Watermarks>" +
"<FeatureName>Parcels:Parcel</FeatureName><FeatureNameType>FeatureClass</FeatureNameType><Filter>AREA &gt; 10</Filter>" +
"<PropertyMapping><Name>ID</Name><Value>Parcel Id</Value></PropertyMapping><Geometry>Geom</Geometry><ToolTip>ID</ToolTip>" +
"<VectorScaleRange><MaxScale>50000</MaxScale>" +
"<AreaTypeStyle><AreaRule><LegendLabel>Big</LegendLabel><Filter>AREA &gt; 100</Filter>" +
 "<Label><Unit>Points</Unit><SizeContext>DeviceUnits</SizeContext><SizeX>10</SizeX><SizeY>10</SizeY><Text>ID</Text><FontName>Arial</FontName><ForegroundColor>ff000000</ForegroundColor><BackgroundColor>ffffffff</BackgroundColor><BackgroundStyle>Opaque</BackgroundStyle><HorizontalAlignment>'Left'</HorizontalAlignment><Bold>true</Bold></Label>" +
 "<AreaSymbolization2D><Fill><FillPattern>Solid</FillPattern><ForegroundColor>ff00ff00</ForegroundColor><BackgroundColor>ff000000</BackgroundColor></Fill>" +
 "<Stroke><LineStyle>Dash</LineStyle><Thickness>0.1</Thickness><Color>ff0000ff</Color><Unit>Points</Unit><SizeContext>DeviceUnits</SizeContext></Stroke></AreaSymbolization2D></AreaRule>" +
 "<ShowInLegend>false</ShowInLegend></AreaTypeStyle>" +
"<LineTypeStyle><LineRule><LegendLabel></LegendLabel><LineSymbolization2D><LineStyle>Solid</LineStyle><Thickness>2</Thickness><Color>ffff0000</Color><Unit>Millimeters</Unit><SizeContext>MappingUnits</SizeContext></LineSymbolization2D>" +
 "<LineSymbolization2D><LineStyle>Dot</LineStyle><Thickness>0.0</Thickness><Color>ff000000</Color><Unit>Centimeters</Unit><SizeContext>DeviceUnits</SizeContext></LineSymbolization2D></LineRule></LineTypeStyle>" +
"<PointTypeStyle><DisplayAsText>false</DisplayAsText><AllowOverpost>false</AllowOverpost><PointRule><LegendLabel>Pt</LegendLabel><PointSymbolization2D>" +
 "<Mark><Unit>Points</Unit><SizeContext>DeviceUnits</SizeContext><SizeX>5</SizeX><SizeY>5</SizeY><Rotation>45</Rotation><Shape>Square</Shape>" +
 "<Fill><FillPattern>Solid</FillPattern><ForegroundColor>ff112233</ForegroundColor><BackgroundColor>ff000000</BackgroundColor></Fill>" +
 "<Edge><LineStyle>Solid</LineStyle><Thickness>1</Thickness><Color>ff000000</Color><Unit>Centimeters</Unit><SizeContext>DeviceUnits</SizeContext></Edge></Mark></PointSymbolization2D></PointRule></PointTypeStyle>" +
"<CompositeTypeStyle><CompositeRule><LegendLabel>Sym</LegendLabel><CompositeSymbolization><SymbolInstance>" +
 "<SimpleSymbolDefinition><Name>Dot</Name><Graphics><Path><Geometry>M -1,0 L 1,0</Geometry><LineColor>%COLOR%</LineColor></Path></Graphics>" +
 "<ParameterDefinition><Parameter><Identifier>%COLOR%</Identifier><DefaultValue>ff000000</DefaultValue></Parameter></ParameterDefinition></SimpleSymbolDefinition>" +
 "<ParameterOverrides><Override><SymbolName>Dot</SymbolName><ParameterIdentifier>COLOR</ParameterIdentifier><ParameterValue>ffff0000</ParameterValue></Override></ParameterOverrides>" +
 "<ScaleX>2.0</ScaleX><UsageContext>Point</UsageContext><GeometryContext>Polygon</GeometryContext></SymbolInstance></CompositeSymbolization></CompositeRule></CompositeTypeStyle>" +
"<ElevationSettings><ZOffset>10</ZOffset><ZExtrusion>2</ZExtrusion><ZOffsetType>Absolute</ZOffsetType><Unit>Meters</Unit></ElevationSettings>" +
"</VectorScaleRange></VectorLayerDefinition></LayerDefinition>";

    // A raster layer with a surface style and a colour style holding a hill shade and two rules.
    public const string Grid =
"<LayerDefinition><GridLayerDefinition><ResourceId>Library://Dem.FeatureSource</ResourceId>" +
"<FeatureName>Dem:Grid</FeatureName><Geometry>Raster</Geometry>" +
"<GridScaleRange><MaxScale>100000</MaxScale>" +
 "<SurfaceStyle><Band>Height</Band><ZeroValue>-10</ZeroValue><DefaultColor>ff808080</DefaultColor></SurfaceStyle>" +
 "<ColorStyle><HillShade><Band>Height</Band><Azimuth>315</Azimuth><Altitude>45</Altitude></HillShade><BrightnessFactor>0.2</BrightnessFactor>" +
  "<ColorRule><LegendLabel>Low</LegendLabel><Filter>Height &lt; 100</Filter><Color><ExplicitColor>ff00ff00</ExplicitColor></Color></ColorRule>" +
  "<ColorRule><LegendLabel>Rgb</LegendLabel><Color><Bands><RedBand><Band>R</Band><LowBand>1</LowBand><HighBand>2</HighBand><HighChannel>200</HighChannel></RedBand>" +
  "<GreenBand><Band>G</Band></GreenBand><BlueBand><Band>B</Band></BlueBand></Bands></Color></ColorRule></ColorStyle>" +
 "<RebuildFactor>1.5</RebuildFactor></GridScaleRange></GridLayerDefinition></LayerDefinition>";

    // A layer drawn from a sheet of a drawing source.
    public const string Drawing =
"<LayerDefinition><DrawingLayerDefinition><ResourceId>Library://Plan.DrawingSource</ResourceId><Opacity>0.75</Opacity>" +
"<Sheet>Sheet1</Sheet><LayerFilter>Walls,Doors</LayerFilter><MinScale>100</MinScale><ExtendedData1><Tag>x</Tag></ExtendedData1></DrawingLayerDefinition></LayerDefinition>";
}
