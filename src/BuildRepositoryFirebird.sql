/*
 * Replay repository structure, Firebird (dialect 3).
 * Run by FirebirdEmbeddedRepositoryBuilder through FbScript/FbBatchExecution with autocommit,
 * on a database just made with FbConnection.CreateDatabase. Repository.vb reads and writes these
 * tables; Repository.VerifyStructure checks the STRUCTURE_VERSION row at the end.
 */

/* One row per repository object. The object itself is DATA: XML (preceded by a binary data set
   block when SER_METHOD is 1), compressed (COMPRESSION), then encrypted when PASSPHRASE_ID is
   set, with CYPHER, SALT and IV (base64) needed to decrypt it. The other columns hold what the
   XML leaves out or what listing and searching need without reading DATA. */
CREATE TABLE REP_OBJECT (
    OBJ_ID              VARCHAR(128) NOT NULL,
    KIN_ID              VARCHAR(128),
    DESCRIPTION         VARCHAR(1024),
    OBJ_TYPE            VARCHAR(64),
    CLASS_NAME          VARCHAR(255),
    OWNER_NAME          VARCHAR(255),
    CREATED             TIMESTAMP,
    MODIFIED            TIMESTAMP,
    PARENT_ID           VARCHAR(128),
    SYSTEM_FLAG         INTEGER DEFAULT 0 NOT NULL,
    OBJ_VERSION         INTEGER DEFAULT 0 NOT NULL,
    PASSPHRASE_ID       VARCHAR(128),
    CYPHER              INTEGER,
    SALT                VARCHAR(128),
    IV                  VARCHAR(128),
    SER_METHOD          INTEGER DEFAULT 0 NOT NULL,
    COMPRESSION         INTEGER DEFAULT 0 NOT NULL,
    SIZE_COMPRESSED     BIGINT DEFAULT 0 NOT NULL,
    SIZE_UNCOMPRESSED   BIGINT DEFAULT 0 NOT NULL,
    OBJ_DATA            BLOB SUB_TYPE 0,
    CONSTRAINT PK_REP_OBJECT PRIMARY KEY (OBJ_ID)
);

CREATE INDEX IX_REP_OBJECT_TYPE ON REP_OBJECT (OBJ_TYPE);
CREATE INDEX IX_REP_OBJECT_PARENT ON REP_OBJECT (PARENT_ID);
CREATE INDEX IX_REP_OBJECT_PASSPHRASE ON REP_OBJECT (PASSPHRASE_ID);
CREATE DESCENDING INDEX IX_REP_OBJECT_MODIFIED ON REP_OBJECT (MODIFIED);

/* Search attributes from RepositoryObject.AddSearchTerms: the terms as given, and their search
   forms (trimmed, upper case, 64 characters). */
CREATE TABLE REP_ATTRIBUTE (
    OBJ_ID              VARCHAR(128) NOT NULL,
    KEY_TERM            VARCHAR(1024),
    VALUE_TERM          VARCHAR(1024),
    KEY_SEARCH          VARCHAR(64),
    VALUE_SEARCH        VARCHAR(64)
);

CREATE INDEX IX_REP_ATTRIBUTE_OBJ ON REP_ATTRIBUTE (OBJ_ID);
CREATE INDEX IX_REP_ATTRIBUTE_SEARCH ON REP_ATTRIBUTE (KEY_SEARCH, VALUE_SEARCH);

/* OBJ_ID refers to REF_ID: IReferencesMap.References (else RepositoryObject.References), plus
   the passphrase an object is encrypted with. */
CREATE TABLE REP_REFERENCE (
    OBJ_ID              VARCHAR(128) NOT NULL,
    REF_ID              VARCHAR(128) NOT NULL,
    CONSTRAINT PK_REP_REFERENCE PRIMARY KEY (OBJ_ID, REF_ID)
);

CREATE INDEX IX_REP_REFERENCE_REF ON REP_REFERENCE (REF_ID);

/* Marker checked by Repository.VerifyStructure. */
CREATE TABLE REP_STRUCTURE (
    STRUCT_KEY          VARCHAR(64) NOT NULL,
    STRUCT_VALUE        VARCHAR(255),
    CONSTRAINT PK_REP_STRUCTURE PRIMARY KEY (STRUCT_KEY)
);

INSERT INTO REP_STRUCTURE (STRUCT_KEY, STRUCT_VALUE) VALUES ('STRUCTURE_VERSION', '1');
