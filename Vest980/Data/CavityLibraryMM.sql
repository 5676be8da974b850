-- A small sample millimetre cavity library (MMVESTMDToolsLibrary.mdb): a cartridge valve cavity,
-- ports (one with an O-ring groove, one used as an orifice plug, one as a cross-drill plug), a footprint
-- with its drill holes and bolt holes, and bolt holes for mounting holes.
-- As the code reads a cavity: the depths of steps 1 to 11 and of a cartridge cavity's ports count from
-- the bottom of step 0, step 12's from the face; a step's angle is its half-angle from the hole's axis
-- (90 flat, 59 for a 118 degree drill point); NumberOfSteps counts the steps given; a bottom port has
-- a blank diameter, read as 0 (in a cartridge cavity it starts where the drill ends); a lone drill hole is its step 0
-- alone (its port's diameter 0), and a bolt hole's thread is its step 0.
INSERT INTO Libraries (LibraryCode, LibraryName) VALUES (1, 'Cartridge Valves'), (2, 'Ports and Plugs'), (3, 'Footprints'), (4, 'Bolt Holes');

-- A two-port cartridge valve cavity: spot face, thread, two steps and the drill; its valve's envelope.
INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, NumberOfSteps, ThreadCircle1, ThreadSize1, ThreadPitch1, ThreadClass1, LSDepth, LSCircleNumber, MaxLSDepth, MaxPressure, MaxCircle12Dia, AssemblyEnvelopDimensions, FacePreference, Comments)
VALUES (1, 1, 'CV08-2', 'CV', 'CV', 5, '1', '3/4-16 UNF', '16', '2B', '14.3', '1', '16', '350', '14', '40;40;90', 0, 'Two-port cartridge valve cavity');
INSERT INTO CavitySteps VALUES (1, 0, '28', '1', '90'), (1, 1, '19.05', '15', '90'), (1, 2, '15.88', '22.2', '15'), (1, 3, '14.29', '30.2', '15'), (1, 12, '12.7', '41.3', '59');
INSERT INTO CavityPorts VALUES (1, 1, '', '40.3', NULL, 0, 'Pressure', NULL), (1, 2, '15.88', '26', NULL, 0, 'Tank', NULL);
INSERT INTO CavityMachining VALUES (1, 1, 'Drill', 'Drill 12.7', '12.7', '41.3'), (1, 2, 'Form tool', 'CV08-2 form tool', '28', '41.3');
INSERT INTO UnderCuts (UnderCutIndex, LibraryCode, CavityIndex, IsMandatory, CenterOffset, Height, Depth, Diameter, RotationAngle)
VALUES (1, 1, 1, 1, 0, 3, 26, 17.5, 0);

-- An SAE -6 port with its O-ring groove.
INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, NumberOfSteps, ThreadCircle1, ThreadSize1, ThreadPitch1, ThreadClass1, MaxPressure, FacePreference)
VALUES (2, 2, 'SAE-6', 'PORT', 'PORT', 3, '1', '9/16-18 UNF', '18', '2B', '350', 0);
INSERT INTO CavitySteps VALUES (2, 0, '25', '0.5', '90'), (2, 1, '14.3', '12', '90'), (2, 12, '8', '20', '59');
INSERT INTO CavityPorts VALUES (2, 1, '', '20', NULL, 0, 'Pressure', NULL);
INSERT INTO CavityMachining VALUES (2, 1, 'Drill', 'Drill 8', '8', '20'), (2, 2, 'Form tool', 'SAE-6 form tool', '25', '14');
INSERT INTO OringGrooves (OringIndex, LibraryCode, CavityIndex, FootprintIndex, GrooveOuterDia, GrooveWidth, GrooveLength, GrooveRadius, IsCounterBore, DashNumber)
VALUES (1, 2, 2, -1, '17.4', '2.4', '1.6', '0.4', 0, '906');
INSERT INTO OringMachining VALUES (1, 1, 'Groove', 'Groove tool 2.4', '17.4', '1.6');

-- An orifice plug.
INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, NumberOfSteps, ThreadCircle1, ThreadSize1, PlugHeadHeight, InsertionDepth, IsOrifice, FacePreference)
VALUES (3, 2, 'ORIFICE-M6', 'PORT', 'PORT', 3, '1', 'M6x0.75', '2', '8', 1, 0);
INSERT INTO CavitySteps VALUES (3, 0, '9', '0.5', '90'), (3, 1, '6', '6', '90'), (3, 12, '4', '10', '59');
INSERT INTO CavityPorts VALUES (3, 1, '', '10', NULL, 0, 'Pressure', NULL);
INSERT INTO CavityMachining VALUES (3, 1, 'Drill', 'Drill 4', '4', '10');

-- A cross-drill (construction port) plug: its plug closes drills up to 8.5 (MaxCircle12Dia).
INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, NumberOfSteps, ThreadCircle1, ThreadSize1, IsConstructionPort, MaxPressure, MaxCircle12Dia, FacePreference)
VALUES (4, 2, 'PLUG-M10x1', 'PORT', 'PORT', 3, '1', 'M10x1', 1, '420', '8.5', 0);
INSERT INTO CavitySteps VALUES (4, 0, '16', '0.5', '90'), (4, 1, '10', '10', '90'), (4, 12, '8.5', '14', '59');
INSERT INTO CavityPorts VALUES (4, 1, '', '14', NULL, 0, 'Pressure', NULL);

-- A size 6 (D03) valve footprint: four drill holes and four bolt holes.
INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, IsFootPrint, FootPrintOEMName, NumberOfSteps, EnvelopDimensions, FacePreference, Comments)
VALUES (5, 3, 'D03', 'CV', 'FP', 1, 'ISO 4401-03', 0, '46;46;60', 0, 'Size 6 valve interface');
INSERT INTO Cavities (CavityIndex, LibraryCode, ParentCavityIndex, CavityName, CavityType, PortApplicationName, IsFootPrint, CavityXDim, CavityYDim, NumberOfSteps) VALUES
  (6, 3, 5, 'DH 7.5', 'DH', 'P', 1, '21.5', '25.9', 1),
  (7, 3, 5, 'DH 7.5', 'DH', 'T', 1, '12.7', '15.5', 1),
  (8, 3, 5, 'DH 7.5', 'DH', 'A', 1, '21.5', '5.1', 1),
  (9, 3, 5, 'DH 7.5', 'DH', 'B', 1, '30.2', '15.5', 1),
  (10, 3, 5, 'BH M5', 'BH', 'BH1', 1, '0', '0', 2),
  (11, 3, 5, 'BH M5', 'BH', 'BH2', 1, '40.5', '-0.75', 2),
  (12, 3, 5, 'BH M5', 'BH', 'BH3', 1, '40.5', '31.75', 2),
  (13, 3, 5, 'BH M5', 'BH', 'BH4', 1, '0', '31', 2);
INSERT INTO CavitySteps VALUES (6, 0, '7.5', '20', '59'), (7, 0, '7.5', '20', '59'), (8, 0, '7.5', '20', '59'), (9, 0, '7.5', '20', '59'),
  (10, 0, '5', '10', '90'), (10, 12, '4.2', '15', '59'), (11, 0, '5', '10', '90'), (11, 12, '4.2', '15', '59'),
  (12, 0, '5', '10', '90'), (12, 12, '4.2', '15', '59'), (13, 0, '5', '10', '90'), (13, 12, '4.2', '15', '59');
INSERT INTO CavityPorts VALUES (6, 1, '0', '20', 'P', 0, 'Pressure', NULL), (7, 1, '0', '20', 'T', 0, 'Tank', NULL),
  (8, 1, '0', '20', 'A', 0, 'Pressure', NULL), (9, 1, '0', '20', 'B', 0, 'Pressure', NULL);

-- Bolt holes for mounting holes.
INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, NumberOfSteps, ThreadCircle1, ThreadSize1, FacePreference) VALUES
  (14, 4, 'M8x20', 'BH', 'BH', 2, '0', 'M8x1.25', 0),
  (15, 4, 'M10x25', 'BH', 'BH', 2, '0', 'M10x1.5', 0);
INSERT INTO CavitySteps VALUES (14, 0, '8', '20', '90'), (14, 12, '6.8', '24', '59'), (15, 0, '10', '25', '90'), (15, 12, '8.5', '30', '59');
INSERT INTO CavityMachining VALUES (14, 1, 'Drill', 'Drill 6.8', '6.8', '24'), (14, 2, 'Tap', 'Tap M8', '8', '20'),
  (15, 1, 'Drill', 'Drill 8.5', '8.5', '30'), (15, 2, 'Tap', 'Tap M10', '10', '25');
