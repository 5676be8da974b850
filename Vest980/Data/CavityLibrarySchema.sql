-- The cavity library (MMVESTMDToolsLibrary.mdb / InchVESTMDToolsLibrary.mdb): its schema.
-- Read by VESTDatabaseutility980.CavityLibrary and CavityAddOns. Every column of Cavities other than
-- CavityIndex, LibraryCode and ParentCavityIndex is the VESTManifold980.Cavity property of that name;
-- NULL leaves the property unset. Lengths are text in the library's unit, as the code reads them.
CREATE TABLE Libraries (
    LibraryCode INTEGER PRIMARY KEY,
    LibraryName TEXT NOT NULL UNIQUE
);
CREATE TABLE Cavities (
    CavityIndex INTEGER PRIMARY KEY,
    LibraryCode INTEGER NOT NULL REFERENCES Libraries(LibraryCode),
    ParentCavityIndex INTEGER REFERENCES Cavities(CavityIndex), -- the footprint a cavity belongs to, NULL for a cavity or footprint of its own
    CavityName TEXT NOT NULL,
    CavityType TEXT NOT NULL,          -- CV cartridge valve, PORT, DH drill hole, BH bolt hole, LP locating pin
    PortApplicationName TEXT,          -- inside a footprint: what the cavity is for (P, T, A, B, BH1 ...)
    IsFootPrint INTEGER NOT NULL DEFAULT 0,
    FootPrintOEMName TEXT,
    CavityXDim TEXT,                   -- inside a footprint: the cavity's place from the footprint's origin
    CavityYDim TEXT,
    NumberOfSteps INTEGER,
    IsSunCavity INTEGER,
    LSDepth TEXT,
    LSCircleNumber TEXT,
    MaxLSDepth TEXT,
    ThreadCircle1 TEXT, ThreadSize1 TEXT, ThreadPitch1 TEXT, ThreadClass1 TEXT,
    PlugHeadHeight TEXT,
    InsertionDepth TEXT,
    MaxPressure TEXT,
    PlugPort TEXT,
    EnvelopDimensions TEXT,
    AssemblyEnvelopDimensions TEXT,
    MaxCircle12Dia TEXT,
    IsConstructionPort INTEGER,
    IsOrifice INTEGER,
    FacePreference INTEGER,
    Comments TEXT
);
CREATE TABLE CavitySteps (             -- circles 0 (spot face) to 12 (drill)
    CavityIndex INTEGER NOT NULL REFERENCES Cavities(CavityIndex),
    StepNo INTEGER NOT NULL,
    Dia TEXT, Depth TEXT, Angle TEXT,
    PRIMARY KEY (CavityIndex, StepNo)
);
CREATE TABLE CavityPorts (             -- ports 1 to 6 (the cavity's NumberOfPorts is how many it has here)
    CavityIndex INTEGER NOT NULL REFERENCES Cavities(CavityIndex),
    PortNo INTEGER NOT NULL,
    Dia TEXT, Depth TEXT, NetName TEXT, Flow DOUBLE, ConnectionType TEXT, ConnectingCavity TEXT,
    PRIMARY KEY (CavityIndex, PortNo)
);
CREATE TABLE CavityMachining (         -- machining sequence 1 to 7
    CavityIndex INTEGER NOT NULL REFERENCES Cavities(CavityIndex),
    OperationNo INTEGER NOT NULL,
    Operation TEXT, Tool TEXT, Dia TEXT, Depth TEXT,
    PRIMARY KEY (CavityIndex, OperationNo)
);
CREATE TABLE UnderCuts (
    UnderCutIndex INTEGER PRIMARY KEY,
    LibraryCode INTEGER NOT NULL,
    CavityIndex INTEGER NOT NULL REFERENCES Cavities(CavityIndex),
    IsMandatory INTEGER NOT NULL DEFAULT 1,
    CenterOffset DOUBLE NOT NULL, Height DOUBLE NOT NULL, Depth DOUBLE NOT NULL, Diameter DOUBLE NOT NULL, RotationAngle DOUBLE NOT NULL DEFAULT 0
);
CREATE TABLE OringGrooves (
    OringIndex INTEGER PRIMARY KEY,
    LibraryCode INTEGER NOT NULL,
    CavityIndex INTEGER NOT NULL REFERENCES Cavities(CavityIndex),
    FootprintIndex INTEGER NOT NULL DEFAULT -1,  -- the footprint the cavity belongs to, -1 for none
    GrooveOuterDia TEXT NOT NULL, GrooveWidth TEXT NOT NULL, GrooveLength TEXT NOT NULL, GrooveRadius TEXT NOT NULL,
    IsCounterBore INTEGER NOT NULL DEFAULT 0,
    DashNumber TEXT NOT NULL
);
CREATE TABLE OringMachining (
    OringIndex INTEGER NOT NULL REFERENCES OringGrooves(OringIndex),
    OperationNo INTEGER NOT NULL,
    MachiningOperation TEXT, MachiningToolName TEXT, MachiningDiameter TEXT, MachiningDepth TEXT,
    PRIMARY KEY (OringIndex, OperationNo)
);
