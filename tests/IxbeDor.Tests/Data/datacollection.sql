-- Tables that DataCollectionPointRepository reads, with a few points for agent 1 on computers
-- 10 and 11. The server runs with lower_case_table_names=1, as the repository's SQL names
-- h_AgentData in mixed case. Today's rows are dated when this file is loaded.
DROP TABLE IF EXISTS h_agentdata, h_agentdatadaily, h_agentdataweekly, h_agentdatamonthly, h_agentdatayearly;

CREATE TABLE h_agentdata (AgentId INT NOT NULL, ComputerId INT NOT NULL, Value DECIMAL(10,2), EventDate DATETIME NOT NULL);
CREATE TABLE h_agentdatadaily (AgentId INT NOT NULL, ComputerId INT NOT NULL, Value DECIMAL(10,2), EventDate DATE NOT NULL);
CREATE TABLE h_agentdataweekly (AgentId INT NOT NULL, ComputerId INT NOT NULL, Value DECIMAL(10,2), Week INT NOT NULL, Year INT NOT NULL);
CREATE TABLE h_agentdatamonthly (AgentId INT NOT NULL, ComputerId INT NOT NULL, Value DECIMAL(10,2), Month INT NOT NULL, Year INT NOT NULL);
CREATE TABLE h_agentdatayearly (AgentId INT NOT NULL, ComputerId INT NOT NULL, Value DECIMAL(10,2), Year INT NOT NULL);

INSERT INTO h_agentdata VALUES
  (1, 10, 10.00, NOW()),
  (1, 10, 20.00, NOW() - INTERVAL 1 HOUR),
  (1, 10, 99.00, CURDATE() - INTERVAL 3 DAY),
  (2, 10, 50.00, NOW()),
  (1, 11, 30.00, NOW());
INSERT INTO h_agentdatadaily VALUES (1, 10, 5.00, '2024-05-01'), (1, 10, 7.00, '2024-05-02'), (2, 10, 8.00, '2024-05-01');
INSERT INTO h_agentdataweekly VALUES (1, 10, 1.50, 1, 2024), (1, 10, 2.50, 2, 2024), (2, 10, 9.00, 3, 2024);
INSERT INTO h_agentdatamonthly VALUES (1, 10, 3.00, 1, 2024), (1, 10, 4.00, 2, 2024), (2, 10, 9.00, 3, 2024);
INSERT INTO h_agentdatayearly VALUES (1, 10, 6.00, 2023), (1, 10, 8.00, 2024), (2, 10, 9.00, 2022), (1, 11, 1.00, 2024);
