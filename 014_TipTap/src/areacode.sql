-- The area-code database of TipTap (areacode.mdb): the list of countries with area codes and one
-- table of area codes (Code with the trunk zero, Area) per country code. Loaded into areacode.mdb
-- beside the program when that file is missing.
CREATE TABLE CountryList (CountryCode NVARCHAR(10) NOT NULL PRIMARY KEY);
INSERT INTO CountryList (CountryCode) VALUES ('49');
CREATE TABLE [49] (Code NVARCHAR(10) NOT NULL PRIMARY KEY, Area NVARCHAR(100) NOT NULL);
INSERT INTO [49] (Code, Area) VALUES
  ('030', 'Berlin'),
  ('040', 'Hamburg'),
  ('069', 'Frankfurt am Main'),
  ('089', 'München'),
  ('0221', 'Köln'),
  ('0211', 'Düsseldorf'),
  ('0711', 'Stuttgart'),
  ('0341', 'Leipzig'),
  ('0351', 'Dresden'),
  ('0511', 'Hannover'),
  ('0421', 'Bremen'),
  ('0201', 'Essen'),
  ('0231', 'Dortmund'),
  ('0911', 'Nürnberg'),
  ('0228', 'Bonn'),
  ('0621', 'Mannheim'),
  ('0761', 'Freiburg im Breisgau'),
  ('0451', 'Lübeck'),
  ('0431', 'Kiel'),
  ('04101', 'Pinneberg'),
  ('04102', 'Ahrensburg'),
  ('04103', 'Wedel'),
  ('04106', 'Quickborn'),
  ('04193', 'Henstedt-Ulzburg'),
  ('0151', 'Mobilfunk'),
  ('0152', 'Mobilfunk'),
  ('0155', 'Mobilfunk'),
  ('0157', 'Mobilfunk'),
  ('0159', 'Mobilfunk'),
  ('0160', 'Mobilfunk'),
  ('0162', 'Mobilfunk'),
  ('0163', 'Mobilfunk'),
  ('0170', 'Mobilfunk'),
  ('0171', 'Mobilfunk'),
  ('0172', 'Mobilfunk'),
  ('0173', 'Mobilfunk'),
  ('0174', 'Mobilfunk'),
  ('0175', 'Mobilfunk'),
  ('0176', 'Mobilfunk'),
  ('0177', 'Mobilfunk'),
  ('0178', 'Mobilfunk'),
  ('0179', 'Mobilfunk');
INSERT INTO CountryList (CountryCode) VALUES ('43');
CREATE TABLE [43] (Code NVARCHAR(10) NOT NULL PRIMARY KEY, Area NVARCHAR(100) NOT NULL);
INSERT INTO [43] (Code, Area) VALUES
  ('01', 'Wien'),
  ('0316', 'Graz'),
  ('0732', 'Linz'),
  ('0662', 'Salzburg'),
  ('0512', 'Innsbruck'),
  ('0463', 'Klagenfurt'),
  ('02742', 'St. Pölten'),
  ('0650', 'Mobilfunk'),
  ('0660', 'Mobilfunk'),
  ('0664', 'Mobilfunk'),
  ('0676', 'Mobilfunk'),
  ('0699', 'Mobilfunk');
INSERT INTO CountryList (CountryCode) VALUES ('41');
CREATE TABLE [41] (Code NVARCHAR(10) NOT NULL PRIMARY KEY, Area NVARCHAR(100) NOT NULL);
INSERT INTO [41] (Code, Area) VALUES
  ('044', 'Zürich'),
  ('031', 'Bern'),
  ('061', 'Basel'),
  ('022', 'Genf'),
  ('021', 'Lausanne'),
  ('041', 'Luzern'),
  ('071', 'St. Gallen'),
  ('076', 'Mobilfunk'),
  ('077', 'Mobilfunk'),
  ('078', 'Mobilfunk'),
  ('079', 'Mobilfunk');
