-- H7633DK 発注入庫残集計：サンプルデータ（今月から３ヶ月分の発注明細）
INSERT INTO TENPO VALUES (1, '本店'), (2, '駅前店'), (3, '郊外店');

INSERT INTO MAKER VALUES
    (101, 'アルファ'), (102, 'ベータ'), (103, 'ガンマ'), (104, 'デルタ'), (105, 'イプシロン'),
    (106, 'ゼータ'), (107, 'エータ'), (108, 'シータ'), (109, 'イオタ'), (110, 'カッパ');

INSERT INTO KISETU VALUES (1, '春夏'), (2, '秋冬'), (3, '通年');

INSERT INTO HACYU (TENPO, MAKER, KISETU, NDATE, KOSU, SIKOSU, UKIN)
SELECT t.TENPO, m.MAKER, 1 + m.MAKER % 3,
       to_char(date_trunc('month', current_date) + make_interval(days => v.d), 'YYYYMMDD')::INTEGER,
       5 + (t.TENPO * m.MAKER + v.d) % 20, (t.TENPO * m.MAKER + v.d) % 7, 1000 + (m.MAKER % 10) * 500
FROM TENPO t, MAKER m, (VALUES (2), (15), (25), (40), (52), (70), (80)) AS v(d)
WHERE (t.TENPO + m.MAKER + v.d) % 3 <> 0;
