/*
 * Builds a one-zone model with two windows of area 2 and 3 whose orientation values, 330 and 30,
 * lie either side of north, and checks that the report row adds both to the north area alone.
 */
using System;
using System.Collections.Generic;
using WindowSunDurationCalculator.Analysis;
using WindowSunDurationCalculator.Model;
using WindowSunDurationCalculator.Report;
using Xunit;

namespace WindowSunDurationCalculator.Tests
{
    public class ZoneReportFacingTests
    {
        [Fact]
        public void WindowsEitherSideOfNorthAreSummedAsNorthFacing()
        {
            var t3d = new TAS3D.T3DDocument();
            t3d.Create();
            var office = t3d.Building.AddZoneSet("Ground", "", 0).AddZone();
            office.name = "Office";
            var zone = new TasZone(office);
            zone.Windows.Add(new TasWindow("1.1.1", "Glazing", 2, 330, 90, 0, 1, true, "Office"));
            zone.Windows.Add(new TasWindow("1.1.2", "Glazing", 3, 30, 90, 0, 1, true, "Office"));
            var day = new DateTime(2005, 3, 21, 9, 0, 0);
            // Two time steps of the same zone: the north area must still be 5, not 10, so the row
            // counts each window once rather than once per step.
            var results = new Dictionary<DateTime, ZoneResult> { { day, new ZoneResult(zone) }, { day.AddMinutes(5), new ZoneResult(zone) } };

            var row = new rptZoneResult(results);

            Assert.Equal(5, row.AreaN, 3);
            Assert.Equal(0, row.AreaE + row.AreaS + row.AreaW, 3);
        }
    }
}
