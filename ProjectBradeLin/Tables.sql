create table control (Compname1 nvarchar(100), Branch nvarchar(50), Email nvarchar(100), Tel nvarchar(50), GSTNo nvarchar(20),
  Mobile1 nvarchar(20), Mobile2 nvarchar(20), RegCode integer default 0, Version nvarchar(10), MaxUser nvarchar(10), FinYear integer);
