CREATE TABLE tblInvoices (
    ID TEXT PRIMARY KEY,
    signDoc TEXT,
    base64Sent TEXT,
    InvSent TEXT,
    ZatResponseSt TEXT,
    SignRes TEXT,
    SignResSTime TEXT,
    ValRes TEXT,
    StatusCode TEXT,
    StatusTime TEXT,
    updated TEXT,
    XmlStat TEXT
);
