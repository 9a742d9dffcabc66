using System;
using SysGeo = Autodesk.Gis.Map.Platform;

namespace Autodesk.Gis.Map.Platform
{
	/// <summary>
	/// Represents the base storage and of a measurement type.
	/// </summary>
	public enum MeasureUnit
	{
		/// <summary>
		/// Indicates a unit of seconds.
		/// </summary>
		Second = 6008,

		/// <summary>
		/// Indicates a unit of minutes.
		/// </summary>
		Minute = 6006,

		/// <summary>
		/// Indicates a unit of hours.
		/// </summary>
		Hour = 6002,

		/// <summary>
		/// Indicates a unit of days.
		/// </summary>
		Day = 6001,

		/// <summary>
		/// Indicates a unit of US Million Gallons Per Day.
		/// </summary>
		USMillionGallonPerDay = 40020,

		/// <summary>
		/// Indicates a unit of US Gallons Per Day.
		/// </summary>
		USGallonPerDay = 40019,

		/// <summary>
		/// Indicates a unit of US Gallons Per Hour.
		/// </summary>
		USGallonPerHour = 40018,

		/// <summary>
		/// Indicates a unit of US Gallons Per Second.
		/// </summary>
		USGallonPerSecond = 40017,

		/// <summary>
		/// Indicates a unit of US Gallons Per Minute.
		/// </summary>
		USGallonPerMinute = 40016,

		/// <summary>
		/// Indicates a unit of Cubic Yards Per Minute.
		/// </summary>
		CubicYardPerMinute = 40015,

		/// <summary>
		/// Indicates a unit of Cubic Inches Per Minute.
		/// </summary>
		CubicInchPerMinute = 40014,

		/// <summary>
		/// Indicates a unit of Cubic Survey Feet Per Second.
		/// </summary>
		CubicSurveyFootPerSecond = 40013,

		/// <summary>
		/// Indicates a unit of Cubic Feet Per Hour.
		/// </summary>
		CubicFootPerHour = 40012,

		/// <summary>
		/// Indicates a unit of Cubic Feet Per Day.
		/// </summary>
		CubicFootPerDay = 40011,

		/// <summary>
		/// Indicates a unit of Cubic Feet Per Minute.
		/// </summary>
		CubicFootPerMinute = 40010,

		/// <summary>
		/// Indicates a unit of Cubic Feet Per Second.
		/// </summary>
		CubicFootPerSecond = 40009,

		/// <summary>
		/// Indicates a unit of Cubic Meters Per Minute.
		/// </summary>
		CubicMeterPerMinute = 40008,

		/// <summary>
		/// Indicates a unit of Cubic Meters Per Day.
		/// </summary>
		CubicMeterPerDay = 40007,

		/// <summary>
		/// Indicates a unit of Cubic Meters Per Hour.
		/// </summary>
		CubicMeterPerHour = 40006,

		/// <summary>
		/// Indicates a unit of Cubic Meters Per Second.
		/// </summary>
		CubicMeterPerSecond = 40005,

		/// <summary>
		/// Indicates a unit of Million Liters Per Day.
		/// </summary>
		MillionLiterPerDay = 40004,

		/// <summary>
		/// Indicates a unit of Liters Per Hour.
		/// </summary>
		LiterPerHour = 40003,

		/// <summary>
		/// Indicates a unit of Liters Per Day.
		/// </summary>
		LiterPerDay = 40002,

		/// <summary>
		/// Indicates a unit of Liters Per Minute.
		/// </summary>
		LiterPerMinute = 40001,

		/// <summary>
		/// Indicates a unit of Liters Per Second.
		/// </summary>
		LiterPerSecond = 40000,

		/// <summary>
		/// Indicates a unit of Span.
		/// </summary>
		Span = 30015,

		/// <summary>
		/// Indicates a unit of Skein.
		/// </summary>
		Skein = 30014,

		/// <summary>
		/// Indicates a unit of Rope.
		/// </summary>
		Rope = 30013,

		/// <summary>
		/// Indicates a unit of Survey Rod.
		/// </summary>
		SurveyRod = 30012,

		/// <summary>
		/// Indicates a unit of Palm.
		/// </summary>
		Palm = 30011,

		/// <summary>
		/// Indicates a unit of Pace.
		/// </summary>
		Pace = 30010,

		/// <summary>
		/// Indicates a unit of Mil.
		/// </summary>
		Mil = 30009,

		/// <summary>
		/// Indicates a unit of League Statute.
		/// </summary>
		LeagueStatute = 30008,

		/// <summary>
		/// Indicates a unit of League Nautical.
		/// </summary>
		LeagueNautical = 30007,

		/// <summary>
		/// Indicates a unit of Survey Inch.
		/// </summary>
		SurveyInch = 30006,

		/// <summary>
		/// Indicates a unit of Hand.
		/// </summary>
		Hand = 30005,

		/// <summary>
		/// Indicates a unit of Cubit.
		/// </summary>
		Cubit = 30004,

		/// <summary>
		/// Indicates a unit of Chain Engineer.
		/// </summary>
		ChainEngineer = 30003,

		/// <summary>
		/// Indicates a unit of Caliber.
		/// </summary>
		Caliber = 30002,
		
		/// <summary>
		/// Indicates a unit of Cable.
		/// </summary>
		Cable = 30001,

		/// <summary>
		/// Indicates a unit of Bolt.
		/// </summary>
		Bolt = 30000,
		
		/// <summary>
		/// Indicates a unit of Pound Force per Mile.
		/// </summary>
		PoundForcePerMile = 20006,

		/// <summary>
		/// Indicates a unit of Pound Force per Foot.
		/// </summary>
		PoundForcePerFoot = 20005,

		/// <summary>
		/// Indicates a unit of Pound Force per 1000 Yard.
		/// </summary>
		PoundForcePer1000Yard = 20004,

		/// <summary>
		/// Indicates a unit of Pound Force per 1000 Foot.
		/// </summary>
		PoundForcePer1000Foot = 20003,

		/// <summary>
		/// Indicates a unit of Newton per Meter.
		/// </summary>
		NewtonPerMeter = 20002,

		/// <summary>
		/// Indicates a unit of Newton per Kilometer.
		/// </summary>
		NewtonPerKilometer = 20001,

		/// <summary>
		/// Indicates a unit of Ohm per Mile.
		/// </summary>
		OhmPerMile = 19006,

		/// <summary>
		/// Indicates a unit of Ohm per Meter.
		/// </summary>
		OhmPerMeter = 19005,

		/// <summary>
		/// Indicates a unit of Ohm per Kilometer.
		/// </summary>
		OhmPerKilometer = 19004,

		/// <summary>
		/// Indicates a unit of Ohm per Foot.
		/// </summary>
		OhmPerFoot = 19003,

		/// <summary>
		/// Indicates a unit of Ohm per 1000 Yard.
		/// </summary>
		OhmPer1000Yard = 19002,

		/// <summary>
		/// Indicates a unit of Ohm per 1000 Foot.
		/// </summary>
		OhmPer1000Foot = 19001,

		/// <summary>
		/// Indicates a unit of Poundal.
		/// </summary>
		Poundal = 18005,

		/// <summary>
		/// Indicates a unit of Pound Force.
		/// </summary>
		PoundForce = 18004,

		/// <summary>
		/// Indicates a unit of Newton.
		/// </summary>
		Newton = 18003,

		/// <summary>
		/// Indicates a unit of Kilopond.
		/// </summary>
		Kilopond = 18002,

		/// <summary>
		/// Indicates a unit of Dyne.
		/// </summary>
		Dyne = 18001,

		/// <summary>
		/// Indicates a unit of Nanohenry.
		/// </summary>
		Nanohenry = 17004,

		/// <summary>
		/// Indicates a unit of Millihenry.
		/// </summary>
		Millihenry = 17003,

		/// <summary>
		/// Indicates a unit of Microhenry.
		/// </summary>
		Microhenry = 17002,

		/// <summary>
		/// Indicates a unit of Henry.
		/// </summary>
		Henry = 17001,

		/// <summary>
		/// Indicates a unit of Picofarad.
		/// </summary>
		Picofarad = 16005,

		/// <summary>
		/// Indicates a unit of Nanofarad.
		/// </summary>
		Nanofarad = 16004,

		/// <summary>
		/// Indicates a unit of Millifarad.
		/// </summary>
		Millifarad = 16003,

		/// <summary>
		/// Indicates a unit of Microfarad.
		/// </summary>
		Microfarad = 16002,

		/// <summary>
		/// Indicates a unit of Farad.
		/// </summary>
		Farad = 16001,

		/// <summary>
		/// Indicates a unit of Millicoulomb.
		/// </summary>
		Millicoulomb = 15005,

		/// <summary>
		/// Indicates a unit of Milliampere-hour.
		/// </summary>
		Milliamperehour = 15004,

		/// <summary>
		/// Indicates a unit of Kilocoulomb.
		/// </summary>
		Kilocoulomb = 15003,

		/// <summary>
		/// Indicates a unit of Coulomb.
		/// </summary>
		Coulomb = 15002,

		/// <summary>
		/// Indicates a unit of Amperehour.
		/// </summary>
		Amperehour = 15001,

		/// <summary>
		/// Indicates a unit of Siemens.
		/// </summary>
		Siemens = 14003,

		/// <summary>
		/// Indicates a unit of Millisiemens.
		/// </summary>
		Millisiemens = 14002,

		/// <summary>
		/// Indicates a unit of Kilosiemens.
		/// </summary>
		Kilosiemens = 14001,

		/// <summary>
		/// Indicates a unit of Ohm.
		/// </summary>
		Ohm = 13005,

		/// <summary>
		/// Indicates a unit of Milliohm.
		/// </summary>
		Milliohm = 13004,

		/// <summary>
		/// Indicates a unit of Megaohm.
		/// </summary>
		Megaohm = 13003,

		/// <summary>
		/// Indicates a unit of Kiloohm.
		/// </summary>
		Kiloohm = 13002,

		/// <summary>
		/// Indicates a unit of Gigaohm.
		/// </summary>
		Gigaohm = 13001,

		/// <summary>
		/// Indicates a unit of Therm (59 Degree Fahrenheit).
		/// </summary>
		Therm59DegreeFahrenheit = 12013,

		/// <summary>
		/// Indicates a unit of Therm (International Table).
		/// </summary>
		ThermInternationalTable = 12012,

		/// <summary>
		/// Indicates a unit of British Thermal Unit (59 Degree Fahrenheit).
		/// </summary>
		BritishThermalUnit59DegreeFahrenheit = 12011,

		/// <summary>
		/// Indicates a unit of British Thermal Unit (International Table).
		/// </summary>
		BritishThermalUnitInternationalTable = 12010,

		/// <summary>
		/// Indicates a unit of Watthour.
		/// </summary>
		Watthour = 12009,

		/// <summary>
		/// Indicates a unit of Millijoule.
		/// </summary>
		Millijoule = 12008,

		/// <summary>
		/// Indicates a unit of Megawatthour.
		/// </summary>
		Megawatthour = 12007,

		/// <summary>
		/// Indicates a unit of Megajoule.
		/// </summary>
		Megajoule = 12006,

		/// <summary>
		/// Indicates a unit of Joule.
		/// </summary>
		Joule = 12005,

		/// <summary>
		/// Indicates a unit of Kilowatthour.
		/// </summary>
		Kilowatthour = 12004,

		/// <summary>
		/// Indicates a unit of Kilojoule.
		/// </summary>
		Kilojoule = 12003,

		/// <summary>
		/// Indicates a unit of Gigawatthour.
		/// </summary>
		Gigawatthour = 12002,

		/// <summary>
		/// Indicates a unit of Gigajoule.
		/// </summary>
		Gigajoule = 12001,

		/// <summary>
		/// Indicates a unit of Volt Ampere Reactive.
		/// </summary>
		Voltamperereactive = 11903,

		/// <summary>
		/// Indicates a unit of Volt Ampere.
		/// </summary>
		Voltampere = 11902,

		/// <summary>
		/// Indicates a unit of Kilovoltampere Reactive.
		/// </summary>
		Kilovoltamperereactive = 11901,

		/// <summary>
		/// Indicates a unit of Kilovoltampere.
		/// </summary>
		Kilovoltampere = 11900,

		/// <summary>
		/// Indicates a unit of Horse Power (Metric).
		/// </summary>
		HorsepowerMetric = 11009,

		/// <summary>
		/// Indicates a unit of Horse Power (Electrical).
		/// </summary>
		HorsepowerElectrical = 11008,

		/// <summary>
		/// Indicates a unit of Ton of Refrigeration (59 Degree Fahrenheit).
		/// </summary>
		TonOfRefrigeration59DegreeFahrenheit = 11007,

		/// <summary>
		/// Indicates a unit of Ton of Refrigeration (International Table).
		/// </summary>
		TonOfRefrigerationInternationalTable = 11006,

		/// <summary>
		/// Indicates a unit of Watt.
		/// </summary>
		Watt = 11005,

		/// <summary>
		/// Indicates a unit of Milliwatt.
		/// </summary>
		Milliwatt = 11004,

		/// <summary>
		/// Indicates a unit of Megawatt.
		/// </summary>
		Megawatt = 11003,

		/// <summary>
		/// Indicates a unit of Kilowatt.
		/// </summary>
		Kilowatt = 11002,

		/// <summary>
		/// Indicates a unit of Gigawatt.
		/// </summary>
		Gigawatt = 11001,

		/// <summary>
		/// Indicates a unit of Kiloampere.
		/// </summary>
		KiloAmpere = 10003,

		/// <summary>
		/// Indicates a unit of Milliampere.
		/// </summary>
		MilliAmpere = 10002,

		/// <summary>
		/// Indicates a unit of Ampere.
		/// </summary>
		Ampere = 10001,

		/// <summary>
		/// Indicates a unit of Torr.
		/// </summary>
		Torr = 9009,

		/// <summary>
		/// Indicates a unit of Technical Atmosphere.
		/// </summary>
		TechnicalAtmosphere = 9008,

		/// <summary>
		/// Indicates a unit of Standard Atmosphere.
		/// </summary>
		StandardAtmosphere = 9007,

		/// <summary>
		/// Indicates a unit of Psi.
		/// </summary>
		Psi = 9006,

		/// <summary>
		/// Indicates a unit of Pascal.
		/// </summary>
		Pascal = 9005,

		/// <summary>
		/// Indicates a unit of Kilopascal.
		/// </summary>
		Kilopascal = 9004,

		/// <summary>
		/// Indicates a unit of Inch Mercury.
		/// </summary>
		InchMercury = 9003,

		/// <summary>
		/// Indicates a unit of Hectopascal.
		/// </summary>
		Hectopascal = 9002,

		/// <summary>
		/// Indicates a unit of Bar.
		/// </summary>
		Bar = 9001,

		/// <summary>
		/// Indicates a unit of Volt.
		/// </summary>
		Volt = 8003,

		/// <summary>
		/// Indicates a unit of Millivolt.
		/// </summary>
		Millivolt = 8002,

		/// <summary>
		/// Indicates a unit of Kilovolt.
		/// </summary>
		Kilovolt = 8001,

		/// <summary>
		/// Indicates a unit of British Gallon.
		/// </summary>
		GallonUK = 7902,

		/// <summary>
		/// Indicates a unit of U.S. Gallon.
		/// </summary>
		GallonUS = 7901,

		/// <summary>
		/// Indicates a unit of AcreFoot.
		/// </summary>
		AcreFoot = 7900,
		
		/// <summary>
		/// Indicates a unit of Cubic Liter.
		/// </summary>
		Litre = 7005,

		/// <summary>
		/// Indicates a unit of Cubic Yard.
		/// </summary>
		CubicYard = 7020,

		/// <summary>
		/// Indicates a unit of Cubic Meter.
		/// </summary>
		CubicMeter = 7012,

		/// <summary>
		/// Indicates a unit of Cubic Inch.
		/// </summary>
		CubicInch = 7009,

		/// <summary>
		/// Indicates a unit of Cubic Foot.
		/// </summary>
		CubicFoot = 7006,

		/// <summary>
		/// Indicates a unit of Cubic Centimeter.
		/// </summary>
		CubicCentimeter = 7003,

		/// <summary>
		/// Indicates a unit of Nanosecond.
		/// </summary>
		NanoSecond = 6007,

		/// <summary>
		/// Indicates a unit of Millisecond.
		/// </summary>
		MilliSecond = 6005,

		/// <summary>
		/// Indicates a unit of Microsecond.
		/// </summary>
		MicroSecond = 6004,

		/// <summary>
		/// Indicates a unit of Julian Year.
		/// </summary>
		JulianYear = 6003,

		/// <summary>
		/// Indicates a unit of Tonne.
		/// </summary>
		Tonne = 5012,

		/// <summary>
		/// Indicates a unit of Stone.
		/// </summary>
		Stone = 5011,

		/// <summary>
		/// Indicates a unit of Short Ton.
		/// </summary>
		ShortTon = 5010,

		/// <summary>
		/// Indicates a unit of Short HundredWeight.
		/// </summary>
		ShortHundredweight = 5009,

		/// <summary>
		/// Indicates a unit of Pound.
		/// </summary>
		Pound = 5008,

		/// <summary>
		/// Indicates a unit of Ounce.
		/// </summary>
		Ounce = 5007,

		/// <summary>
		/// Indicates a unit of Long Ton.
		/// </summary>
		LongTon = 5006,

		/// <summary>
		/// Indicates a unit of Long HundredWeight.
		/// </summary>
		LongHundredweight = 5005,

		/// <summary>
		/// Indicates a unit of Kilogram.
		/// </summary>
		Kilogram = 5004,

		/// <summary>
		/// Indicates a unit of Gram.
		/// </summary>
		Gram = 5003,

		/// <summary>
		/// Indicates a unit of Grain.
		/// </summary>
		Grain = 5002,

		/// <summary>
		/// Indicates a unit of Dram.
		/// </summary>
		Dram = 5001,
		
		/// <summary>
		/// Indicates a unit of Rankine.
		/// </summary>
		Rankine = 4004,

		/// <summary>
		/// Indicates a unit of kelvin.
		/// </summary>
		Kelvin = 4003,

		/// <summary>
		/// Indicates a unit of Fahrenheit.
		/// </summary>
		Fahrenheit = 4002,

		/// <summary>
		/// Indicates a unit of Celsius.
		/// </summary>
		Celsius = 4001,

		/// <summary>
		/// Indicates a unit of Radian (Counter Clockwise).
		/// </summary>
		RadianCounterClockwise = 3006,

		/// <summary>
		/// Indicates a unit of Radian (Clockwise).
		/// </summary>
		RadianClockwise = 3005,

		/// <summary>
		/// Indicates a unit of Gon (Counter Clockwise).
		/// </summary>
		GonCounterClockwise = 3004,

		/// <summary>
		/// Indicates a unit of Gon (Clockwise).
		/// </summary>
		GonClockwise = 3003,

		/// <summary>
		/// Indicates a unit of Degree (Counter Clockwise).
		/// </summary>
		DegreeCounterClockwise = 3002,

		/// <summary>
		/// Indicates a unit of Degree (Clockwise).
		/// </summary>
		DegreeClockwise = 3001,

		/// <summary>
		/// Indicates a unit of Hectare.
		/// </summary>
		Hectare = 2008,

		/// <summary>
		/// Indicates a unit of Are.
		/// </summary>
		Are = 2004,

		/// <summary>
		/// Indicates a unit of Acre.
		/// </summary>
		Acre = 2900,

		/// <summary>
		/// Indicates a unit of Square Survey Yard.
		/// </summary>
		SquareSurveyYard = 2057,

		/// <summary>
		/// Indicates a unit of Square Survey Mile.
		/// </summary>
		SquareSurveyMile = 2056,

		/// <summary>
		/// Indicates a unit of Square Survey Link.
		/// </summary>
		SquareSurveyLink = 2055,

		/// <summary>
		/// Indicates a unit of Square Survey Foot.
		/// </summary>
		SquareSurveyFoot = 2054,

		/// <summary>
		/// Indicates a unit of Square Survey Chain.
		/// </summary>
		SquareSurveyChain = 2053,

		/// <summary>
		/// Indicates a unit of Square Sears Yard.
		/// </summary>
		SquareSearsYard = 2052,

		/// <summary>
		/// Indicates a unit of Square Sears Mile.
		/// </summary>
		SquareSearsMile = 2051,

		/// <summary>
		/// Indicates a unit of Square Sears Link.
		/// </summary>
		SquareSearsLink = 2050,

		/// <summary>
		/// Indicates a unit of Square Sears Foot.
		/// </summary>
		SquareSearsFoot = 2049,

		/// <summary>
		/// Indicates a unit of Square Sears Chain.
		/// </summary>
		SquareSearsChain = 2048,

		/// <summary>
		/// Indicates a unit of Square Rod.
		/// </summary>
		SquareRod = 2047,

		/// <summary>
		/// Indicates a unit of Square Nautical Mile UK.
		/// </summary>
		SquareNauticalMileUK = 2046,

		/// <summary>
		/// Indicates a unit of Square Nautical Mile.
		/// </summary>
		SquareNauticalMile = 2045,

		/// <summary>
		/// Indicates a unit of Square Modified American Yard.
		/// </summary>
		SquareModifiedAmericanYard = 2044,

		/// <summary>
		/// Indicates a unit of Square Modified American Mile.
		/// </summary>
		SquareModifiedAmericanMile = 2043,

		/// <summary>
		/// Indicates a unit of Square Modified American Link.
		/// </summary>
		SquareModifiedAmericanLink = 2042,

		/// <summary>
		/// Indicates a unit of Square Modified American Foot.
		/// </summary>
		SquareModifiedAmericanFoot = 2041,

		/// <summary>
		/// Indicates a unit of Square Modified American Chain.
		/// </summary>
		SquareModifiedAmericanChain = 2040,

		/// <summary>
		/// Indicates a unit of Square Link.
		/// </summary>
		SquareLink = 2039,

		/// <summary>
		/// Indicates a unit of Square Indian Yard.
		/// </summary>
		SquareIndianYard = 2038,

		/// <summary>
		/// Indicates a unit of Square Indian Mile.
		/// </summary>
		SquareIndianMile = 2037,

		/// <summary>
		/// Indicates a unit of Square Indian Link.
		/// </summary>
		SquareIndianLink = 2036,

		/// <summary>
		/// Indicates a unit of Square Indian Foot.
		/// </summary>
		SquareIndianFoot = 2035,

		/// <summary>
		/// Indicates a unit of Square Indian Chain.
		/// </summary>
		SquareIndianChain = 2034,

		/// <summary>
		/// Indicates a unit of Square Furlong.
		/// </summary>
		SquareFurlong = 2033,

		/// <summary>
		/// Indicates a unit of Square Fathom.
		/// </summary>
		SquareFathom = 2032,

		/// <summary>
		/// Indicates a unit of Square Clarke Yard.
		/// </summary>
		SquareClarkeYard = 2031,

		/// <summary>
		/// Indicates a unit of Square Clarke Mile.
		/// </summary>
		SquareClarkeMile = 2030,

		/// <summary>
		/// Indicates a unit of Square Clarke Link.
		/// </summary>
		SquareClarkeLink = 2029,

		/// <summary>
		/// Indicates a unit of Square Clarke Foot.
		/// </summary>
		SquareClarkeFoot = 2028,

		/// <summary>
		/// Indicates a unit of Square Clarke Chain.
		/// </summary>
		SquareClarkeChain = 2027,

		/// <summary>
		/// Indicates a unit of Square Chain.
		/// </summary>
		SquareChain = 2026,

		/// <summary>
		/// Indicates a unit of Square Benoit Yard.
		/// </summary>
		SquareBenoitYard = 2025,

		/// <summary>
		/// Indicates a unit of Square Benoit Mile.
		/// </summary>
		SquareBenoitMile = 2024,

		/// <summary>
		/// Indicates a unit of Square Benoit Link.
		/// </summary>
		SquareBenoitLink = 2023,

		/// <summary>
		/// Indicates a unit of Square Benoit Foot.
		/// </summary>
		SquareBenoitFoot = 2022,

		/// <summary>
		/// Indicates a unit of Square Benoit Chain.
		/// </summary>
		SquareBenoitChain = 2021,

		/// <summary>
		/// Indicates a unit of Square Yard.
		/// </summary>
		SquareYard = 2020,

		/// <summary>
		/// Indicates a unit of Square Parsec.
		/// </summary>
		SquareParsec = 2019,

		/// <summary>
		/// Indicates a unit of Square Nanometer.
		/// </summary>
		SquareNanometer = 2018,

		/// <summary>
		/// Indicates a unit of Square Millifoot.
		/// </summary>
		SquareMillifoot = 2017,

		/// <summary>
		/// Indicates a unit of Square Millimeter.
		/// </summary>
		SquareMillimeter = 2016,

		/// <summary>
		/// Indicates a unit of Square Mile.
		/// </summary>
		SquareMile = 2015,

		/// <summary>
		/// Indicates a unit of Square Micrometer.
		/// </summary>
		SquareMicrometer = 2014,

		/// <summary>
		/// Indicates a unit of Square Microfoot.
		/// </summary>
		SquareMicrofoot = 2013,

		/// <summary>
		/// Indicates a unit of Square Meter.
		/// </summary>
		SquareMeter = 2012,

		/// <summary>
		/// Indicates a unit of Square Lightyear.
		/// </summary>
		SquareLightyear = 2011,

		/// <summary>
		/// Indicates a unit of Square Kilometer.
		/// </summary>
		SquareKilometer = 2010,

		/// <summary>
		/// Indicates a unit of Square Inch.
		/// </summary>
		SquareInch = 2009,

		/// <summary>
		/// Indicates a unit of Square Hectometer.
		/// </summary>
		SquareHectometer = 2008,

		/// <summary>
		/// Indicates a unit of Square Gigameter.
		/// </summary>
		SquareGigameter = 2007,

		/// <summary>
		/// Indicates a unit of Square Foot.
		/// </summary>
		SquareFoot = 2006,

		/// <summary>
		/// Indicates a unit of Square Decimeter.
		/// </summary>
		SquareDecimeter = 2005,

		/// <summary>
		/// Indicates a unit of Square Decameter.
		/// </summary>
		SquareDecameter = 2004,

		/// <summary>
		/// Indicates a unit of Square Centimeter.
		/// </summary>
		SquareCentimeter = 2003,

		/// <summary>
		/// Indicates a unit of Square Astronomical Unit.
		/// </summary>
		SquareAstronomicalUnit = 2002,

		/// <summary>
		/// Indicates a unit of Square Angstroem.
		/// </summary>
		SquareAngstroem = 2001,

		/// <summary>
		/// Indicates a unit of Survey Yard.
		/// </summary>
		SurveyYard = 1057,

		/// <summary>
		/// Indicates a unit of Survey Mile.
		/// </summary>
		SurveyMile = 1056,

		/// <summary>
		/// Indicates a unit of Survey Link.
		/// </summary>
		SurveyLink = 1055,

		/// <summary>
		/// Indicates a unit of Survey Foot.
		/// </summary>
		SurveyFoot = 1054,

		/// <summary>
		/// Indicates a unit of Survey Chain.
		/// </summary>
		SurveyChain = 1053,

		/// <summary>
		/// Indicates a unit of Sears Yard.
		/// </summary>
		SearsYard = 1052,

		/// <summary>
		/// Indicates a unit of Sears Mile.
		/// </summary>
		SearsMile = 1051,

		/// <summary>
		/// Indicates a unit of Sears Link.
		/// </summary>
		SearsLink = 1050,

		/// <summary>
		/// Indicates a unit of Sears Foot.
		/// </summary>
		SearsFoot = 1049,

		/// <summary>
		/// Indicates a unit of Sears Chain.
		/// </summary>
		SearsChain = 1048,

		/// <summary>
		/// Indicates a unit of Rod.
		/// </summary>
		Rod = 1047,

		/// <summary>
		/// Indicates a unit of Nautical Mile UK.
		/// </summary>
		NauticalMileUK = 1046,

		/// <summary>
		/// Indicates a unit of Nautical Mile.
		/// </summary>
		NauticalMile = 1045,

		/// <summary>
		/// Indicates a unit of Modified American Yard.
		/// </summary>
		ModifiedAmericanYard = 1044,

		/// <summary>
		/// Indicates a unit of Modified American Mile.
		/// </summary>
		ModifiedAmericanMile = 1043,

		/// <summary>
		/// Indicates a unit of Modified American Link.
		/// </summary>
		ModifiedAmericanLink = 1042,

		/// <summary>
		/// Indicates a unit of Modified American Foot.
		/// </summary>
		ModifiedAmericanFoot = 1041,

		/// <summary>
		/// Indicates a unit of Modified American Chain.
		/// </summary>
		ModifiedAmericanChain = 1040,

		/// <summary>
		/// Indicates a unit of Link.
		/// </summary>
		Link = 1039,

		/// <summary>
		/// Indicates a unit of Indian Yard.
		/// </summary>
		IndianYard = 1038,

		/// <summary>
		/// Indicates a unit of Indian Mile.
		/// </summary>
		IndianMile = 1037,

		/// <summary>
		/// Indicates a unit of Indian Link.
		/// </summary>
		IndianLink = 1036,

		/// <summary>
		/// Indicates a unit of Indian Foot.
		/// </summary>
		IndianFoot = 1035,

		/// <summary>
		/// Indicates a unit of Indian Chain.
		/// </summary>
		IndianChain = 1034,

		/// <summary>
		/// Indicates a unit of Furlong.
		/// </summary>
		Furlong = 1033,

		/// <summary>
		/// Indicates a unit of Fathom.
		/// </summary>
		Fathom = 1032,

		/// <summary>
		/// Indicates a unit of Clarke Yard.
		/// </summary>
		ClarkeYard = 1031,

		/// <summary>
		/// Indicates a unit of Clarke Mile.
		/// </summary>
		ClarkeMile = 1030,

		/// <summary>
		/// Indicates a unit of Clarke Link.
		/// </summary>
		ClarkeLink = 1029,

		/// <summary>
		/// Indicates a unit of Clarke Foot.
		/// </summary>
		ClarkeFoot = 1028,

		/// <summary>
		/// Indicates a unit of Clarke Chain.
		/// </summary>
		ClarkeChain = 1027,

		/// <summary>
		/// Indicates a unit of Chain.
		/// </summary>
		Chain = 1026,

		/// <summary>
		/// Indicates a unit of Benoit Yard.
		/// </summary>
		BenoitYard = 1025,

		/// <summary>
		/// Indicates a unit of Benoit Mile.
		/// </summary>
		BenoitMile = 1024,

		/// <summary>
		/// Indicates a unit of Benoit Link.
		/// </summary>
		BenoitLink = 1023,

		/// <summary>
		/// Indicates a unit of Benoit Foot.
		/// </summary>
		BenoitFoot = 1022,

		/// <summary>
		/// Indicates a unit of Benoit Chain.
		/// </summary>
		BenoitChain = 1021,

		/// <summary>
		/// Indicates a unit of Yard.
		/// </summary>
		Yard = 1020,

		/// <summary>
		/// Indicates a unit of Parsec.
		/// </summary>
		Parsec = 1019,

		/// <summary>
		/// Indicates a unit of Millimicron (Nanometer).
		/// </summary>
		Millimicron = 1018,

		/// <summary>
		/// Indicates a unit of Nanometer (Millimicron).
		/// </summary>
		Nanometer = 1018,

		/// <summary>
		/// Indicates a unit of Millifoot.
		/// </summary>
		Millifoot = 1017,

		/// <summary>
		/// Indicates a unit of Millimeter.
		/// </summary>
		Millimeter = 1016,

		/// <summary>
		/// Indicates a unit of Mile.
		/// </summary>
		Mile = 1015,

		/// <summary>
		/// Indicates a unit of Micron (Micrometer).
		/// </summary>
		Micron = 1014,

		/// <summary>
		/// Indicates a unit of Micrometer (Micron).
		/// </summary>
		Micrometer = 1014,

		/// <summary>
		/// Indicates a unit of Microfoot.
		/// </summary>
		Microfoot = 1013,

		/// <summary>
		/// Indicates a unit of Meter.
		/// </summary>
		Meter = 1012,

		/// <summary>
		/// Indicates a unit of Lightyear.
		/// </summary>
		Lightyear = 1011,

		/// <summary>
		/// Indicates a unit of Kilometer.
		/// </summary>
		Kilometer = 1010,

		/// <summary>
		/// Indicates a unit of Inch.
		/// </summary>
		Inch = 1009,

		/// <summary>
		/// Indicates a unit of Hectometer.
		/// </summary>
		Hectometer = 1008,

		/// <summary>
		/// Indicates a unit of Gigameter.
		/// </summary>
		Gigameter = 1007,

		/// <summary>
		/// Indicates a unit of Foot.
		/// </summary>
		Foot = 1006,

		/// <summary>
		/// Indicates a unit of Decimeter.
		/// </summary>
		Decimeter = 1005,

		/// <summary>
		/// Indicates a unit of Decameter.
		/// </summary>
		Decameter = 1004,

		/// <summary>
		/// Indicates a unit of Centimeter.
		/// </summary>
		Centimeter = 1003,

		/// <summary>
		/// Indicates a unit of Astronomical Unit.
		/// </summary>
		AstronomicalUnit = 1002,

		/// <summary>
		/// Indicates a unit of Angstroem.
		/// </summary>
		Angstroem = 1001,

		/// <summary>
		/// Indicates an unknown measurement unit.
		/// </summary>
		Unknown = 0,
	};
}
