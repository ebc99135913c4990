-- Tabela dos lotes de etiquetas que o crPrint grava, imprime e apaga
CREATE TABLE isi_Etiquetas (
    Guid nvarchar(38) NOT NULL,
    Artigo nvarchar(50) NOT NULL,
    Etiq_Numero int NOT NULL,
    Preco money NOT NULL
);
