-- The FlexReport database's project list, read by the configurator's GetProjectList and added to by
-- SaveProjectList.
CREATE TABLE tblProjects (
    ProjectID INT IDENTITY(1,1) PRIMARY KEY,
    Project NVARCHAR(255) NOT NULL
);
