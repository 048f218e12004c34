CREATE PROCEDURE GetFolAct(IN pTabla VARCHAR(64))
BEGIN
    -- The current folio (last num_doc) of a book table.
    SET @sqlFolAct = CONCAT('SELECT IFNULL(MAX(num_doc), 0) AS FolAct FROM `', pTabla, '`');
    PREPARE stmtFolAct FROM @sqlFolAct;
    EXECUTE stmtFolAct;
    DEALLOCATE PREPARE stmtFolAct;
END
