-- Sample data to try MT0907: company 1, stores 1-3, customers closing on the 15th, the 20th and month end (99).
-- Slips are dated in the current month (to_char(.., 'YYYYMMDD')), the earlier carry on last month's 15th.
INSERT INTO SYSTM (KAISYA, HAJIME, SIME) VALUES (1, 4, 99);
INSERT INTO TENPO (KAISYA, CD, NAME) VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '港店');
INSERT INTO KMF (KAISYA, CD, NAME, SIME) VALUES
 (1, 1001, '山田商店', 15), (1, 1002, '鈴木食品', 15), (1, 2001, '佐藤工務店', 20), (1, 9901, '田中書店', 99);
ALTER SEQUENCE URIITZ_SEQ_999 RESTART WITH 101;
INSERT INTO URTZT (KAISYA, TENPO, KUBN, KYAKU, CCD, S_DATE, DDATE, DENP, DKUBN, DATA1, TANTO, TNMTNO, PGMID)
SELECT 1, t, 0, k, k, d, d, n, dk, v, 1, 1, 'SAMPLE'
  FROM (SELECT t, k, CAST(to_char(date_trunc('month', current_date) + make_interval(months => mo, days => dd - 1), 'YYYYMMDD') AS integer) AS d,
               n, dk, v
          FROM (VALUES (1, 1001, -1, 15, 1, 100, 5000),
                       (1, 1001, -1, 10, 2, 1, 9999),
                       (1, 1001, 0, 5, 3, 1, 3000),
                       (1, 1001, 0, 10, 4, 2, -500),
                       (1, 1001, 0, 12, 5, 3, 2000),
                       (1, 1001, 0, 15, 6, 1, 1000),
                       (1, 1001, 0, 20, 7, 1, 700),
                       (2, 1001, 0, 8, 8, 1, 1200),
                       (1, 1002, 0, 3, 9, 1, 800),
                       (1, 1002, 0, 15, 10, 3, 800),
                       (1, 2001, 0, 18, 11, 1, 4000),
                       (3, 9901, 0, 2, 12, 1, 2500)) AS s (t, k, mo, dd, n, dk, v)) AS x;
