-- A small manufacturer-data database (.tpdi) for the tests: the tables and columns the plug-in's SQL reads,
-- one boiler, one recovery ventilator (efficiencies in percent), one chilled beam, an air- and a water-source outdoor unit with an indoor unit each.
-- Units as the plug-in reads them: capacities (also the indoor units' correction CA/SHC) in kW, air flows in l/s,
-- indoor-unit fan power in kW, recovery-ventilator fan power in W.
CREATE TABLE Version (VersionNo INTEGER);
CREATE TABLE Images (ImageID INTEGER PRIMARY KEY, Image BLOB);
CREATE TABLE Manufacturer (ManufacturerID INTEGER PRIMARY KEY, Name TEXT, Images_ImageID INTEGER);
CREATE TABLE Catalog (CatalogID INTEGER PRIMARY KEY, Name TEXT, Catalog_CatalogID INTEGER);
CREATE TABLE OutdoorUnit (OutdoorUnitID INTEGER PRIMARY KEY, Name TEXT, Manufacturer_ManufacturerID INTEGER, Catalog_CatalogID INTEGER,
  Images_ImageID INTEGER, OutdoorUnitType_OutdoorUnitTypeID INTEGER, NominalCoolingCapacity REAL, NominalCoolingPowerInput REAL,
  NominalHeatingCapacity REAL, NominalHeatingPowerInput REAL, StandByPowerInput REAL, MaxNoIndoorUnits INTEGER, HeatRecovery TEXT,
  HVRF TEXT, IndexValue REAL, WaterFlowRate REAL, PressureDrop REAL);
CREATE TABLE IndoorUnit (IndoorUnitID INTEGER PRIMARY KEY, Name TEXT, Manufacturer_ManufacturerID INTEGER, Catalog_CatalogID INTEGER,
  Images_ImageID INTEGER, NominalCoolingCapacity REAL, NominalCoolingPowerInput REAL, NominalHeatingCapacity REAL, NominalHeatingPowerInput REAL);
CREATE TABLE OU_IU_Pair (OU_IU_PairID INTEGER PRIMARY KEY, OutdoorUnit_OutdoorUnitID INTEGER, IndoorUnit_IndoorUnitID INTEGER);
CREATE TABLE OU_IU_Pair_CapacityLookUp (OU_IU_Pair_OU_IU_PairID INTEGER, IU_CT_IU_CTID INTEGER);
CREATE TABLE IU_CT (IU_CTID INTEGER PRIMARY KEY, Mode_ModeID INTEGER, Variable_VariableID INTEGER, ODB REAL, OWB REAL, IDB REAL, IWB REAL, CA REAL, SHC REAL);
CREATE TABLE IU_Fan (IndoorUnit_IndoorUnitID INTEGER, Description TEXT, FlowRate REAL, PowerInput REAL);
CREATE TABLE OU_CT (OutdoorUnit_OutdoorUnitID INTEGER, Mode_ModeID INTEGER, Variable_VariableID INTEGER, DB REAL, WB REAL, InletWaterTemp REAL, RC REAL, RPI REAL);
CREATE TABLE OU_CTI (OutdoorUnit_OutdoorUnitID INTEGER, Mode_ModeID INTEGER, Variable_VariableID INTEGER, TotalIndexValue REAL, RC REAL, RPI REAL);
CREATE TABLE OU_CFD (OutdoorUnit_OutdoorUnitID INTEGER, Mode_ModeID INTEGER, Variable_VariableID INTEGER, ODB REAL, CF REAL);
CREATE TABLE OU_CRPL (OutdoorUnit_OutdoorUnitID INTEGER, Mode_ModeID INTEGER, Variable_VariableID INTEGER, PEL REAL, TotalIndex REAL, CF REAL);
CREATE TABLE OU_CWPL (OutdoorUnit_OutdoorUnitID INTEGER, Mode_ModeID INTEGER, Variable_VariableID INTEGER, PEL REAL, CF REAL);
CREATE TABLE OU_CWV (OutdoorUnit_OutdoorUnitID INTEGER, Mode_ModeID INTEGER, Variable_VariableID INTEGER, WaterVolume REAL, RC REAL, RPI REAL, PressureDrop REAL);
CREATE TABLE OU_PP (OutdoorUnit_OutdoorUnitID INTEGER, Mode_ModeID INTEGER, HPL REAL, CPL REAL, PP REAL);
CREATE TABLE HeatPumpBoiler (HeatPumpBoilerID INTEGER PRIMARY KEY, Name TEXT, Manufacturer_ManufacturerID INTEGER, Catalog_CatalogID INTEGER,
  Images_ImageID INTEGER, PressureDrop REAL);
CREATE TABLE HPB_Capacity (HeatPumpBoiler_HeatPumpBoilerID INTEGER, ODB REAL, WaterTemp REAL, Capacity REAL);
CREATE TABLE HPB_Efficiency (HeatPumpBoiler_HeatPumpBoilerID INTEGER, ODB REAL, WaterTemp REAL, PartLoad REAL, COP REAL);
CREATE TABLE HPB_CWF (HeatPumpBoiler_HeatPumpBoilerID INTEGER, WaterFlowRate REAL, RC REAL, RPI REAL, PressureDrop REAL);
CREATE TABLE HPB_CRH (HeatPumpBoiler_HeatPumpBoilerID INTEGER, ODB REAL, RH REAL, RC REAL);
CREATE TABLE RecoveryVentilator (RecoveryVentilatorID INTEGER PRIMARY KEY, Name TEXT, Manufacturer_ManufacturerID INTEGER, Catalog_CatalogID INTEGER, Images_ImageID INTEGER);
CREATE TABLE RV_Parameters (RecoveryVentilator_RecoveryVentilatorID INTEGER, Description TEXT, FlowRate REAL, PowerInput REAL,
  SensibleEfficiency REAL, EnthalpyEfficiencyHeating REAL, EnthalpyEfficiencyCooling REAL);
CREATE TABLE ChilledBeam (ChilledBeamID INTEGER PRIMARY KEY, Name TEXT, Description TEXT, IsActive TEXT, Manufacturer_ManufacturerID INTEGER,
  Catalog_CatalogID INTEGER, Images_ImageID INTEGER, MinMassFlowRate REAL, MaxMassFlowRate REAL, MinMassFlowRateHeating REAL,
  MaxMassFlowRateHeating REAL, MinBeamLength REAL, MaxBeamLength REAL, BeamLengthIncrement REAL, ConstantA REAL, ConstantB REAL,
  ConstantC REAL, MinVOverL REAL, MaxVOverL REAL, CoolingQEquation INTEGER, HeatingQEquation INTEGER, CoolingdPEquation INTEGER,
  HeatingdPEquation INTEGER, RadiantProportion REAL);

INSERT INTO Version VALUES (2);
INSERT INTO Images VALUES (1, NULL);
INSERT INTO Manufacturer VALUES (1, 'Acme', 1);
INSERT INTO Catalog VALUES (1, 'Plant', NULL);
INSERT INTO Catalog VALUES (2, 'Boilers', 1);

INSERT INTO HeatPumpBoiler VALUES (1, 'HB-25', 1, 2, 1, 12.5);
INSERT INTO HPB_Capacity VALUES (1, -5, 35, 20), (1, -5, 45, 18), (1, 7, 35, 25), (1, 7, 45, 22);
INSERT INTO HPB_Efficiency VALUES (1, -5, 35, 50, 3.0), (1, -5, 35, 100, 2.8), (1, 7, 35, 50, 4.2), (1, 7, 35, 100, 4.0);
INSERT INTO HPB_CWF VALUES (1, 0.5, 0.9, 0.95, 10), (1, 1.0, 1.0, 1.0, 25);

INSERT INTO RecoveryVentilator VALUES (1, 'RV-500', 1, 1, 1);
INSERT INTO RV_Parameters VALUES (1, 'Low', 70, 40, 80, 70, 60), (1, 'High', 140, 90, 75, 65, 55);

INSERT INTO ChilledBeam VALUES (1, 'CB-600', 'Active beam', 'True', 1, 1, 1, 0.02, 0.1, 0.02, 0.1, 1.2, 3.0, 0.3,
  1.5, 2000, 300, 0, 100, 1, 1, 1, 1, 0.3);

-- Heat pumps (type 1 air source, 2 water source; mode 1 heating, 2 cooling; variable 1 capacity, 2 power input).
INSERT INTO Catalog VALUES (3, 'Heat pumps', 1);
INSERT INTO OutdoorUnit VALUES (1, 'AO-14', 1, 3, 1, 1, 14.0, 4.0, 16.0, 4.2, 0.025, 4, 'false', 'false', 100, NULL, NULL),
  (2, 'WO-22', 1, 3, 1, 2, 22.4, 5.0, 25.0, 5.2, 0.03, 4, 'false', 'false', 200, 1.2, 15);
INSERT INTO OU_CT VALUES (1, 2, 1, 25, 19, NULL, 1.05, 0.9), (1, 2, 1, 35, 19, NULL, 1.0, 1.0),
  (1, 2, 2, 25, 19, NULL, 1.05, 0.9), (1, 2, 2, 35, 19, NULL, 1.0, 1.0),
  (1, 1, 1, -5, -6, NULL, 0.7, 0.9), (1, 1, 1, 7, 6, NULL, 1.0, 1.0),
  (1, 1, 2, -5, -6, NULL, 0.7, 0.9), (1, 1, 2, 7, 6, NULL, 1.0, 1.0),
  (2, 2, 1, NULL, NULL, 20, 1.05, 0.9), (2, 2, 1, NULL, NULL, 30, 0.95, 1.1),
  (2, 2, 2, NULL, NULL, 20, 1.05, 0.9), (2, 2, 2, NULL, NULL, 30, 0.95, 1.1),
  (2, 1, 1, NULL, NULL, 10, 0.9, 1.0), (2, 1, 1, NULL, NULL, 20, 1.0, 1.0),
  (2, 1, 2, NULL, NULL, 10, 0.9, 1.0), (2, 1, 2, NULL, NULL, 20, 1.0, 1.0);
INSERT INTO OU_CTI VALUES (1, 2, 1, 50, 0.6, 0.5), (1, 2, 1, 100, 1.0, 1.0), (1, 2, 2, 50, 0.6, 0.5), (1, 2, 2, 100, 1.0, 1.0),
  (1, 1, 1, 50, 0.6, 0.5), (1, 1, 1, 100, 1.0, 1.0), (1, 1, 2, 50, 0.6, 0.5), (1, 1, 2, 100, 1.0, 1.0);
INSERT INTO OU_CWV VALUES (2, 2, 1, 0.8, 0.95, 1.0, 10), (2, 2, 1, 1.2, 1.0, 1.0, 15),
  (2, 1, 1, 0.8, 0.95, 1.0, 10), (2, 1, 1, 1.2, 1.0, 1.0, 15);
INSERT INTO IndoorUnit VALUES (1, 'IU-28', 1, 3, 1, 2.8, 0.05, 3.2, 0.05), (2, 'IW-36', 1, 3, 1, 3.6, 0.06, 4.0, 0.06);
INSERT INTO OU_IU_Pair VALUES (1, 1, 1), (2, 2, 2);
INSERT INTO IU_CT VALUES (1, 2, 1, 25, NULL, 27, 19, 2.94, 2.16), (2, 2, 1, 35, NULL, 27, 19, 2.8, 2.04),
  (3, 1, 1, NULL, 6, 20, NULL, 3.2, 3.2), (4, 1, 1, NULL, -5, 20, NULL, 2.56, 2.56),
  (5, 2, 1, 25, NULL, 27, 19, 3.78, 2.7), (6, 2, 1, 35, NULL, 27, 19, 3.6, 2.6),
  (7, 1, 1, NULL, 6, 20, NULL, 4.0, 4.0), (8, 1, 1, NULL, -5, 20, NULL, 3.2, 3.2);
INSERT INTO OU_IU_Pair_CapacityLookUp VALUES (1, 1), (1, 2), (1, 3), (1, 4), (2, 5), (2, 6), (2, 7), (2, 8);
INSERT INTO IU_Fan VALUES (1, 'Low', 100, 0.02), (1, 'High', 150, 0.03), (2, 'Low', 140, 0.04), (2, 'High', 200, 0.08);
INSERT INTO OU_CRPL VALUES (1, 2, 1, 7.5, NULL, 1.0), (1, 2, 1, 50, NULL, 0.9), (1, 1, 1, 7.5, NULL, 1.0), (1, 1, 1, 50, NULL, 0.95),
  (2, 2, 1, 7.5, NULL, 1.0), (2, 2, 1, 50, NULL, 0.9), (2, 1, 1, 7.5, NULL, 1.0), (2, 1, 1, 50, NULL, 0.95);
INSERT INTO OU_CFD VALUES (1, 1, 1, -5, 0.9), (1, 1, 1, 7, 1.0);
