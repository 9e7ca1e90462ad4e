CREATE TABLE ReportTypes (ReportTypeID INTEGER PRIMARY KEY, Description TEXT NOT NULL);
CREATE TABLE ScheduledReports (
  ReportID INTEGER PRIMARY KEY,
  ReportName TEXT NOT NULL,
  Owner TEXT NOT NULL,
  Description TEXT NOT NULL DEFAULT '',
  ReportType INTEGER NOT NULL REFERENCES ReportTypes (ReportTypeID),
  ReportTime TEXT NOT NULL DEFAULT '',
  ScheduleType TEXT NOT NULL DEFAULT '',
  Enabled BIT NOT NULL DEFAULT 1
);
CREATE TABLE SecurityAdminRoles (UserID TEXT NOT NULL, Role TEXT NOT NULL, PRIMARY KEY (UserID, Role));
CREATE TABLE GridSettings (
  UserID TEXT NOT NULL,
  GridName TEXT NOT NULL,
  ScreenResolution TEXT NOT NULL,
  PageSize INTEGER NOT NULL,
  PRIMARY KEY (UserID, GridName, ScreenResolution)
);
