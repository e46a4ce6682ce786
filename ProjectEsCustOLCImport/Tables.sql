create table acm (Code integer, Name nvarchar(100), Slcd nvarchar(2), ChqClearType nvarchar(1), GlType nvarchar(1),
  Gstno nvarchar(20) default '', Fathername nvarchar(100), InvName nvarchar(100) default '', Addons integer default 0,
  Telephone nvarchar(50), EMail nvarchar(100), EsVersion integer, CustMaxUser nvarchar(10) default '', DataSepTill integer default 0);
create table AcmDeleted (Code integer, Name nvarchar(100), SyncMark nvarchar(1));
create table Callreport (Srlno integer, ProblemType integer, ProblemDescription nvarchar(100), Slcd nvarchar(2), Acno integer,
  Remarks nvarchar(500), CallDate nvarchar(20), CallTime nvarchar(10), CallAmPm nvarchar(2), Mobile1 nvarchar(20), Mobile2 nvarchar(20),
  Branch nvarchar(50), ProjectType nvarchar(20), Name nvarchar(100), Offline nvarchar(1), CallType integer, UserName nvarchar(100),
  ExecutiveName nvarchar(100), ExecutiveRemark nvarchar(500), CallStatus integer, CloseDate nvarchar(20), CloseTime nvarchar(10),
  CloseAmPm nvarchar(2), SyncTag nvarchar(1));
create table acmcontact (Slcd nvarchar(2), Acno integer, Name nvarchar(50), Degn nvarchar(50), Mobile nvarchar(20),
  Division nvarchar(50), mEmail nvarchar(100), Srlno integer);
create table StaffCheckIn (StaffCode nvarchar(20), Acno integer, sDate nvarchar(30), sTime nvarchar(10));
create table StaffAttendence (Acno integer, Vdt nvarchar(30), Timing nvarchar(10), Mark nvarchar(1), CustCode integer);
