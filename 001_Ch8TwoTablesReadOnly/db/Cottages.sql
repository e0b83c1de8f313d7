-- Cottages: the tables that 001's page reads, with a little sample data.
CREATE TABLE States (
    StateCode nvarchar(50) NOT NULL PRIMARY KEY,
    StateName nvarchar(50) NULL
);

CREATE TABLE Guests (
    [Last Name] nvarchar(15) NULL,
    [First Name] nvarchar(25) NULL,
    Street nvarchar(50) NULL,
    City nvarchar(25) NULL,
    State nvarchar(2) NULL,
    Zip nvarchar(10) NULL,
    Phone nvarchar(12) NOT NULL PRIMARY KEY,
    email nvarchar(30) NULL,
    [Last Visit Date] nvarchar(50) NULL,
    Room nvarchar(50) NULL
);

INSERT INTO States (StateCode, StateName) VALUES ('CA', 'California');
INSERT INTO States (StateCode, StateName) VALUES ('NV', 'Nevada');
INSERT INTO States (StateCode, StateName) VALUES ('OR', 'Oregon');

INSERT INTO Guests ([Last Name], [First Name], Street, City, State, Zip, Phone, email, [Last Visit Date], Room)
    VALUES ('Alvarez', 'Maria', '12 Ocean Ave', 'Monterey', 'CA', '93940', '831-555-0142', 'maria@example.com', '6/14/2004', 'Cedar');
INSERT INTO Guests ([Last Name], [First Name], Street, City, State, Zip, Phone, email, [Last Visit Date], Room)
    VALUES ('Baker', 'Tom', '480 Pine St', 'Fresno', 'CA', '93721', '559-555-0177', NULL, '9/2/2003', 'Redwood');
INSERT INTO Guests ([Last Name], [First Name], Street, City, State, Zip, Phone, email, [Last Visit Date], Room)
    VALUES ('Nguyen', 'Linh', '7 River Rd', 'Bend', 'OR', '97701', '541-555-0190', 'linh@example.com', '3/21/2005', 'Spruce');
