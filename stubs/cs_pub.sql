CREATE TABLE tblDiagnosis (
    Id TEXT PRIMARY KEY,
    Icd TEXT,
    Status TEXT,
    Brief TEXT,
    Narrative TEXT,
    ReplicationModified TEXT
);
