-- The tool library (ToolingAndManufacturing.mdb): its schema and a small sample of drills, flat bottom
-- drills and orifice plugs. Read by VESTDatabaseutility980.ToolLibrary.
CREATE TABLE Tools (
    ToolIndex INTEGER PRIMARY KEY,
    ToolType INTEGER NOT NULL,   -- 1 drill, 2 flat bottom drill, 3 orifice plug (ToolLibrary.VestToolType)
    Unit TEXT NOT NULL,          -- 'MM' or 'Inch'
    ToolName TEXT,
    Diameter DOUBLE NOT NULL,
    MaxDepth DOUBLE NOT NULL       -- the deepest hole the tool makes
);
INSERT INTO Tools (ToolType, Unit, ToolName, Diameter, MaxDepth) VALUES
  (1, 'MM', 'Drill 4', 4, 40), (1, 'MM', 'Drill 6', 6, 60), (1, 'MM', 'Drill 6.8', 6.8, 70), (1, 'MM', 'Drill 8', 8, 90),
  (1, 'MM', 'Drill 8.5', 8.5, 90), (1, 'MM', 'Drill 10', 10, 120), (1, 'MM', 'Drill 12', 12, 150), (1, 'MM', 'Drill 12.7', 12.7, 150),
  (2, 'MM', 'Flat bottom drill 8', 8, 40), (2, 'MM', 'Flat bottom drill 10', 10, 50), (2, 'MM', 'Flat bottom drill 16', 16, 60),
  (3, 'MM', 'Orifice plug 6', 6, 8), (3, 'MM', 'Orifice plug 8', 8, 10), (3, 'MM', 'Orifice plug 10', 10, 12),
  (1, 'Inch', 'Drill 1/4', 0.25, 2.5), (1, 'Inch', 'Drill 5/16', 0.3125, 3), (1, 'Inch', 'Drill 1/2', 0.5, 6),
  (2, 'Inch', 'Flat bottom drill 3/8', 0.375, 2), (3, 'Inch', 'Orifice plug 1/4', 0.25, 0.3);
