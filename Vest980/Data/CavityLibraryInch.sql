-- A small sample inch cavity library (InchVESTMDToolsLibrary.mdb): a cartridge valve cavity, a port
-- and bolt holes, read as the millimetre library's header says.
INSERT INTO Libraries (LibraryCode, LibraryName) VALUES (1, 'Cartridge Valves'), (2, 'Ports and Plugs'), (4, 'Bolt Holes');

INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, NumberOfSteps, ThreadCircle1, ThreadSize1, ThreadPitch1, ThreadClass1, LSDepth, LSCircleNumber, MaxPressure, MaxCircle12Dia, FacePreference)
VALUES (1, 1, 'CV08-2', 'CV', 'CV', 5, '1', '3/4-16 UNF', '16', '2B', '0.563', '1', '5000', '0.55', 0);
INSERT INTO CavitySteps VALUES (1, 0, '1.1', '0.04', '90'), (1, 1, '0.75', '0.59', '90'), (1, 2, '0.625', '0.874', '15'), (1, 3, '0.5625', '1.189', '15'), (1, 12, '0.5', '1.626', '59');
INSERT INTO CavityPorts VALUES (1, 1, '', '1.586', NULL, 0, 'Pressure', NULL), (1, 2, '0.625', '1.024', NULL, 0, 'Tank', NULL);
INSERT INTO CavityMachining VALUES (1, 1, 'Drill', 'Drill 1/2', '0.5', '1.626');

INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, NumberOfSteps, ThreadCircle1, ThreadSize1, FacePreference)
VALUES (2, 2, 'SAE-6', 'PORT', 'PORT', 3, '1', '9/16-18 UNF', 0);
INSERT INTO CavitySteps VALUES (2, 0, '1', '0.02', '90'), (2, 1, '0.5625', '0.47', '90'), (2, 12, '0.3125', '0.79', '59');
INSERT INTO CavityPorts VALUES (2, 1, '', '0.79', NULL, 0, 'Pressure', NULL);

INSERT INTO Cavities (CavityIndex, LibraryCode, CavityName, CavityType, PortApplicationName, NumberOfSteps, ThreadCircle1, ThreadSize1, FacePreference)
VALUES (3, 4, '5/16-18', 'BH', 'BH', 2, '0', '5/16-18 UNC', 0);
INSERT INTO CavitySteps VALUES (3, 0, '0.3125', '0.75', '90'), (3, 12, '0.257', '1', '59');
