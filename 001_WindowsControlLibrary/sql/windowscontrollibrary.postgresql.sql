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

-- ClassMultiLogManager's log table (EnumTableStoreType.数据表: one table, named after EnumTableName.多媒体传输表).
CREATE TABLE IF NOT EXISTS 多媒体传输表 (
  sn SERIAL PRIMARY KEY,
  msgSender VARCHAR(100) NOT NULL DEFAULT '',
  sendDeviceNum VARCHAR(100) NOT NULL DEFAULT '',
  msgContent VARCHAR(2000) NOT NULL DEFAULT '',
  rcvDeviceNum VARCHAR(100) NOT NULL DEFAULT '',
  msgReceiver VARCHAR(100) NOT NULL DEFAULT '',
  msgType INT NOT NULL DEFAULT 0,
  msgReceiverName VARCHAR(100) NOT NULL DEFAULT '',
  createDate TIMESTAMP NOT NULL DEFAULT now(),
  subMsgType INT NOT NULL DEFAULT 0,
  tag VARCHAR(500) NOT NULL DEFAULT '',
  isRead BOOLEAN NOT NULL DEFAULT false
);
