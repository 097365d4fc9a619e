-- The school record (id 1) and its municipality: the rest of the reference data and the pupils are the user's.
-- The central's address and key come from scripts/services.sh (psql -v central_url=... -v central_key=...).
INSERT INTO dbo.Escola (Pk_Escola, CodigoEscola, CodigoMunicipio, EndpointCentralMatriculas, AppKey)
VALUES (1, '172261', '1105', :'central_url', :'central_key');
INSERT INTO dbo.Concelhos_MISI (CodConc, IDWinga, Concelho) VALUES ('1105', 1105, 'Cascais');
