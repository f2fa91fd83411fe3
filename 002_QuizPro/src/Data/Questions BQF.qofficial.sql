-- Questions BQF.qofficial: the official question file QuesStart opens for BQF (ModQues Info/Ques tables, ModSql Control).
-- A made-up sample, not scripture: questions on the invented "Harvest" text of St BQF.sql, one per kind (EnumQuesKindBQF 0-6)
-- in each of chapters 1 and 2. QuesRefxLow/High are that file's verse keys (Harvest 1:1-6 = 1-6, Harvest 2:1-6 = 7-12).
-- Dates are Date.ToBinary (ticks of 2025-08-01). Build: sqlite3 "Questions BQF.qofficial" < "Questions BQF.qofficial.sql"
CREATE TABLE Control (ControlSeason INTEGER, ControlSeasonSub TEXT NULL, ControlOrgcode TEXT, ControlExtension TEXT NULL, ControlPassword TEXT NULL, ControlDriver TEXT NULL);
CREATE TABLE Info (InfoGuid TEXT, InfoDateTimeCreated INTEGER, InfoDescrip TEXT, InfoAuthor TEXT, InfoCopyright TEXT, InfoTheme TEXT, InfoPackage TEXT, InfoCodeValidThru TEXT,
  InfoSetMax INTEGER, InfoSetQuesPer INTEGER, InfoSegs INTEGER, InfoRangeType INTEGER, InfoRangeBreakdownx INTEGER, InfoRangeChapters TEXT, InfoRangeCustomRefxLow INTEGER, InfoRangeCustomRefxHigh INTEGER);
CREATE TABLE Ques (QuesKey INTEGER PRIMARY KEY, QuesGuid TEXT, QuesGuids TEXT, QuesDateTimeCreated INTEGER, QuesDateTimeModified INTEGER, QuesAuthor TEXT, QuesSet INTEGER, QuesNbr INTEGER,
  QuesKeywordx INTEGER, QuesRefxLow INTEGER, QuesRefxHigh INTEGER, QuesListid INTEGER, QuesListid2 INTEGER, QuesListids TEXT, QuesKind INTEGER, QuesCategory INTEGER,
  QuesPoints INTEGER, QuesLevel INTEGER, QuesRating INTEGER, QuesSpeed INTEGER, QuesError INTEGER, QuesHeader TEXT, QuesQuestion TEXT, QuesAnswer TEXT, QuesAutoTags TEXT, QuesTags TEXT,
  QuesStatus INTEGER, QuesUsedCount INTEGER, QuesBatchKey INTEGER, QuesTournKey INTEGER);
INSERT INTO Control VALUES (2025, 'fall', 'BQF', 'qofficial', '', '');
INSERT INTO Info VALUES ('5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0a01', 638896032000000000, 'BQF sample questions', 'Quiz Pro sample', '', 'Harvest', '', '', 0, 0, 0, 0, 0, '', 0, 0);
INSERT INTO Ques (QuesKey, QuesGuid, QuesGuids, QuesDateTimeCreated, QuesDateTimeModified, QuesAuthor, QuesSet, QuesNbr, QuesKeywordx, QuesRefxLow, QuesRefxHigh,
  QuesListid, QuesListid2, QuesListids, QuesKind, QuesCategory, QuesPoints, QuesLevel, QuesRating, QuesSpeed, QuesError, QuesHeader, QuesQuestion, QuesAnswer, QuesAutoTags, QuesTags,
  QuesStatus, QuesUsedCount, QuesBatchKey, QuesTournKey) VALUES
 (1, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b01', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 3, 3, 0, 0, '', 0, 0, 0, 0, 0, 0, 0, '', 'Who carried a basket of bread and cheese?', 'Tobin [her brother]', '', '', 0, 0, 0, 0),
 (2, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b02', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 8, 8, 0, 0, '', 0, 0, 0, 0, 0, 0, 0, '', 'Who showed the children how to carry water?', 'Elsa, the Weavers'' teacher', '', '', 0, 0, 0, 0),
 (3, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b03', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 2, 2, 0, 0, '', 1, 0, 0, 0, 0, 0, 0, '', 'What colors were the blossoms?', 'White and pink', '', '', 0, 0, 0, 0),
 (4, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b04', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 9, 9, 0, 0, '', 1, 0, 0, 0, 0, 0, 0, '', 'What did each child fill at the well?', 'A bucket', '', '', 0, 0, 0, 0),
 (5, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b05', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 1, 1, 0, 0, '', 2, 0, 0, 0, 0, 0, 0, '', 'When did Mara walk to the old orchard?', 'In the spring', '', '', 0, 0, 0, 0),
 (6, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b06', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 7, 7, 0, 0, '', 2, 0, 0, 0, 0, 0, 0, '', 'When did the river run low?', 'In the summer', '', '', 0, 0, 0, 0),
 (7, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b07', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 5, 5, 0, 0, '', 3, 0, 0, 0, 0, 0, 0, '', 'Where did the Millers come from?', 'From Ashford', '', '', 0, 0, 0, 0),
 (8, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b08', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 9, 9, 0, 0, '', 3, 0, 0, 0, 0, 0, 0, '', 'Where did each child walk with a bucket?', 'To the orchard', '', '', 0, 0, 0, 0),
 (9, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b09', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 4, 4, 0, 0, '', 4, 0, 0, 0, 0, 0, 0, '', 'Why did Mara want to plant the new trees soon?', 'To plant them before the rain comes', '', '', 0, 0, 0, 0),
 (10, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b10', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 12, 12, 0, 0, '', 4, 0, 0, 0, 0, 0, 0, '', 'Why did the people of Riverton sing together?', 'The clouds returned', '', '', 0, 0, 0, 0),
 (11, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b11', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 5, 6, 0, 0, '', 5, 0, 0, 0, 0, 0, 0, '', 'How did the Millers come to help with the work?', 'With shovels and a cart', '', '', 0, 0, 0, 0),
 (12, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b12', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 11, 11, 0, 0, '', 5, 0, 0, 0, 0, 0, 0, '', 'How many buckets did Tobin count in a single day?', 'Forty-two (*FF* buckets)', '', '', 0, 0, 0, 0),
 (13, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b13', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 4, 4, 0, 0, '', 6, 0, 0, 0, 0, 0, 0, '', 'Quote the verse in which Mara speaks of planting.', '“We will plant ten new trees,” said Mara, “before the rain comes.”', '', '', 0, 0, 0, 0),
 (14, '5f0e6c1a-3b7d-4c2e-9a41-7d2b8e6f0b14', '', 638896032000000000, 638896032000000000, '', 0, 0, 0, 10, 10, 0, 0, '', 6, 0, 0, 0, 0, 0, 0, '', 'Quote the verse in which Elsa speaks of patience.', '“Patience grows the sweetest fruit,” Elsa told them.', '', '', 0, 0, 0, 0);
