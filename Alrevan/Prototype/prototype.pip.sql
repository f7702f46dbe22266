-- Prototype pipelines database (copied to each project's .pip): the tables in their final layout,
-- with the first pipeline and pipe type the program itself seeds.
CREATE TABLE pipes_list (pipes_id LONG, pipes_name TEXT(20) COLLATE NOCASE, UpdateFlag BIT, pipes_type SMALLINT, pipes_profile TEXT(10) COLLATE NOCASE, MHpref TEXT(10) COLLATE NOCASE, MHPrefNew SMALLINT, PipeNamePrefix TEXT(20) COLLATE NOCASE, NameFirstSt TEXT(30) COLLATE NOCASE, DistBetweenStations REAL, StDispayInterval REAL, pipes_elevation DOUBLE, first_number LONG, Smooth SMALLINT);
CREATE TABLE pipes_types (pipes_type TEXT(20) COLLATE NOCASE, midot TEXT(20) COLLATE NOCASE, cover TEXT(10) COLLATE NOCASE, keep_slopes BIT, pipe_cover TEXT(10) COLLATE NOCASE, [auto drops] BIT, slope_calculation SMALLINT, pipes_devision SMALLINT, external_drop REAL);
CREATE TABLE manholes (pipes_id LONG, manholes_id INTEGER PRIMARY KEY AUTOINCREMENT, manholes_name TEXT(20) COLLATE NOCASE, manholes_x DOUBLE, manholes_y DOUBLE, manholes_st DOUBLE, manholes_ele DOUBLE, il_lt TEXT(20) COLLATE NOCASE, il_rt TEXT(20) COLLATE NOCASE, slope DOUBLE, diameter REAL, size TEXT(20) COLLATE NOCASE, pop REAL, height REAL, ip BIT, manholes_coor TEXT(10) COLLATE NOCASE, ground DOUBLE, shape SMALLINT, il2 TEXT(20) COLLATE NOCASE, Type TEXT(60) COLLATE NOCASE, Discharge TEXT(20) COLLATE NOCASE, manholes_material TEXT(30) COLLATE NOCASE, azimut TEXT(30) COLLATE NOCASE, angleRotate TEXT(30) COLLATE NOCASE, manhole_IL TEXT(30) COLLATE NOCASE, wall_thick REAL, receptor REAL, profile_size TEXT COLLATE NOCASE);
CREATE TABLE crossings (pipes_id LONG, station DOUBLE, i_l DOUBLE, diameter REAL, type TEXT(20) COLLATE NOCASE, ground REAL, cross_min REAL, dh REAL, layerName TEXT COLLATE NOCASE, entityName TEXT COLLATE NOCASE, Entity TEXT COLLATE NOCASE, profile_size TEXT COLLATE NOCASE, X DOUBLE, Y DOUBLE, CrossP_ID LONG);
CREATE TABLE existing_ground (ground_station DOUBLE, ground_elevation REAL, pipes_id LONG, indexput SMALLINT);
CREATE TABLE design (station DOUBLE, elevation DOUBLE, dh DOUBLE, slope DOUBLE, pipes_id LONG, diam DOUBLE, matName TEXT COLLATE NOCASE, wallThick REAL, devName TEXT COLLATE NOCASE, flowRate REAL, Valve1 TEXT COLLATE NOCASE, Valve2 TEXT COLLATE NOCASE, size REAL, cosize TEXT COLLATE NOCASE, compdevice TEXT COLLATE NOCASE);
CREATE TABLE sewage_depths (depth REAL);
CREATE TABLE drainage_depths (depth REAL);
CREATE TABLE designed_ground (pipes_id LONG, station DOUBLE, elevation REAL, indexput SMALLINT);
CREATE TABLE sizes_round (depth REAL, size TEXT(20) COLLATE NOCASE);
CREATE TABLE sizes_square (depth REAL, size TEXT(20) COLLATE NOCASE);
CREATE TABLE cables (pipes_id LONG, manholes_coor TEXT(20) COLLATE NOCASE, manholes TEXT(20) COLLATE NOCASE, station DOUBLE, distance DOUBLE, number SMALLINT, diameter REAL, manholes_x DOUBLE, manholes_y DOUBLE, elevation DOUBLE, depth DOUBLE, ground DOUBLE, height REAL, type TEXT(20) COLLATE NOCASE, length REAL, width REAL);
CREATE TABLE cables_center (pipes_id LONG, ip TEXT(20) COLLATE NOCASE, radius REAL, center_x DOUBLE, center_y DOUBLE);
CREATE TABLE type_list (type TEXT(20) COLLATE NOCASE, length DOUBLE, width DOUBLE);
CREATE TABLE cross_type (type TEXT(20) COLLATE NOCASE, description TEXT(60) COLLATE NOCASE, cross_min REAL);
CREATE TABLE materials (inputind SMALLINT, matName TEXT(30) COLLATE NOCASE, friction DOUBLE, eFactor DOUBLE, pipe_type REAL);
CREATE TABLE devices (inputind SMALLINT, devName TEXT(40) COLLATE NOCASE, inletV TEXT(20) COLLATE NOCASE, outletV TEXT(20) COLLATE NOCASE);
CREATE TABLE commercial (inputind SMALLINT, calOrifSize SMALLINT, cType TEXT COLLATE NOCASE, recVavA TEXT COLLATE NOCASE, recVavB TEXT COLLATE NOCASE, recVavAfile LONGTEXT COLLATE NOCASE, recVavBfile LONGTEXT COLLATE NOCASE);
CREATE TABLE typeValve (indexput SMALLINT, TypeN TEXT(20) COLLATE NOCASE, block LONGTEXT COLLATE NOCASE);
CREATE TABLE AutoDesignStations (pipes_id LONG, Fromst DOUBLE, Tost DOUBLE, Slope REAL, depth REAL, indexput SMALLINT);
CREATE TABLE Sleeves (pipes_id LONG, fromStation REAL, toStation REAL, diameter REAL, wallthickness REAL, material TEXT COLLATE NOCASE);
CREATE TABLE DesignGridCaptions ([index] SMALLINT, englishCaption TEXT COLLATE NOCASE, userCaption TEXT COLLATE NOCASE, userHebrewCaption TEXT COLLATE NOCASE, isVisible BIT);
CREATE TABLE Units ([index] TEXT COLLATE NOCASE, pipelinesType TEXT COLLATE NOCASE, unitType TEXT COLLATE NOCASE, unit TEXT COLLATE NOCASE);
INSERT INTO pipes_list (pipes_id, pipes_name) VALUES (1, '1');
INSERT INTO pipes_types (pipes_type, midot, cover) VALUES ('Drainage', 'Cm', '50');
