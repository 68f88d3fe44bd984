-- Tables of 001's table managers, for ModuleSql.dllDatabaseType = postGreSql.
CREATE TABLE IF NOT EXISTS taxiCallRecord (
  sn SERIAL PRIMARY KEY,
  callDate TIMESTAMP NOT NULL DEFAULT now(),
  src VARCHAR(200) NOT NULL DEFAULT '',
  callMan VARCHAR(50) NOT NULL DEFAULT '',
  Dst VARCHAR(200) NOT NULL DEFAULT '',
  humenNum INT NOT NULL DEFAULT 0,
  subscribeDate TIMESTAMP NOT NULL DEFAULT now(),
  callPhone VARCHAR(50) NOT NULL DEFAULT '',
  callType INT NOT NULL DEFAULT 0,
  InputMan VARCHAR(50) NOT NULL DEFAULT '',
  centersn INT NOT NULL DEFAULT 0,
  memo VARCHAR(500) NOT NULL DEFAULT '',
  createDate TIMESTAMP NOT NULL DEFAULT now()
);
