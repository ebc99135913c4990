-- SUBSTITUTO: esquema e dados de exemplo das tabelas do Sage 100C que o programa lê
-- (só as colunas que as consultas nomeiam). Corre no substituto do SQL Server.
CREATE TABLE ARTIGOS (CODIGO nvarchar(50), NOME nvarchar(100), INACTIVO int, ARTOUDES int, CODREF nvarchar(50),
    TMHOR nvarchar(10), TMVER nvarchar(10), MEDHOR nvarchar(10), MEDVERT nvarchar(10),
    PVP3_COM_IVA money, PVPSIVA money, IVA int);
CREATE TABLE MEDTAMCO (CODTIPOM nvarchar(10), CODMED nvarchar(10), DESCRICA nvarchar(50), POSIMP int);
CREATE TABLE REFVIS (REF nvarchar(50), CODTIPOM nvarchar(10), MEDIDA nvarchar(10));
CREATE TABLE TPDOC (CODIGO nvarchar(10), DESCR nvarchar(50), ENTIDADE int, AREAG int, NATCONTA int);
CREATE TABLE NOMSERIE (TIPODOC nvarchar(10), SERIE int, DESCR nvarchar(50));
CREATE TABLE RGIVA (CODIGO int, TX1 float, TX2 float, TX3 float, TX4 float, MERCADO int);
CREATE TABLE DOCGCCAB (TPDOC nvarchar(10), SERIE int, NNUMDOC int, ANO int, RGIVA int);
CREATE TABLE DOCGCLIN (TPDOCUM nvarchar(10), SERIE int, NNUMDOC int, ANO int, TPLINHA int, ARTIGO nvarchar(50),
    DESCR nvarchar(100), QUANT float);

-- artigos simples (um por código de IVA), um inativo, e a camisola com tamanhos e cores e as suas variantes
INSERT INTO ARTIGOS VALUES ('CANETA', 'Caneta azul', 0, 0, '', '', '', '', '', 1.50, 10, 1);
INSERT INTO ARTIGOS VALUES ('LIVRO', 'Livro de receitas', 0, 0, '', '', '', '', '', 12.00, 10, 2);
INSERT INTO ARTIGOS VALUES ('PAO', 'Pão de forma', 0, 0, '', '', '', '', '', 2.10, 20, 3);
INSERT INTO ARTIGOS VALUES ('SELO', 'Selo', 0, 0, '', '', '', '', '', 0.90, 7.80, 4);
INSERT INTO ARTIGOS VALUES ('VELHO', 'Artigo inativo', 1, 0, '', '', '', '', '', 1.00, 1, 1);
INSERT INTO ARTIGOS VALUES ('CAMISOLA', 'Camisola de lã', 0, 0, '', 'TAM', 'COR', '', '', 30.00, 24.39, 1);
INSERT INTO ARTIGOS VALUES ('CAMISOLA-AZ-S', 'Camisola de lã azul S', 0, 0, 'CAMISOLA', 'TAM', 'COR', 'S', 'AZ', 30.00, 24.39, 1);
INSERT INTO ARTIGOS VALUES ('CAMISOLA-AZ-M', 'Camisola de lã azul M', 0, 0, 'CAMISOLA', 'TAM', 'COR', 'M', 'AZ', 30.00, 24.39, 1);
INSERT INTO ARTIGOS VALUES ('CAMISOLA-AZ-L', 'Camisola de lã azul L', 0, 0, 'CAMISOLA', 'TAM', 'COR', 'L', 'AZ', 32.00, 26.02, 1);
INSERT INTO ARTIGOS VALUES ('CAMISOLA-VM-S', 'Camisola de lã vermelha S', 0, 0, 'CAMISOLA', 'TAM', 'COR', 'S', 'VM', 30.00, 24.39, 1);
INSERT INTO ARTIGOS VALUES ('CAMISOLA-VM-M', 'Camisola de lã vermelha M', 0, 0, 'CAMISOLA', 'TAM', 'COR', 'M', 'VM', 30.00, 24.39, 1);
INSERT INTO ARTIGOS VALUES ('CAMISOLA-VM-L', 'Camisola de lã vermelha L', 0, 0, 'CAMISOLA', 'TAM', 'COR', 'L', 'VM', 32.00, 26.02, 1);

INSERT INTO MEDTAMCO VALUES ('TAM', 'S', 'Pequeno', 1);
INSERT INTO MEDTAMCO VALUES ('TAM', 'M', 'Médio', 2);
INSERT INTO MEDTAMCO VALUES ('TAM', 'L', 'Grande', 3);
INSERT INTO MEDTAMCO VALUES ('TAM', 'XL', 'Muito grande', 4);
INSERT INTO MEDTAMCO VALUES ('COR', 'VM', 'Vermelho', 2);
INSERT INTO MEDTAMCO VALUES ('COR', 'AZ', 'Azul', 1);
INSERT INTO REFVIS VALUES ('CAMISOLA', 'TAM', 'S');
INSERT INTO REFVIS VALUES ('CAMISOLA', 'TAM', 'M');
INSERT INTO REFVIS VALUES ('CAMISOLA', 'TAM', 'L');
INSERT INTO REFVIS VALUES ('CAMISOLA', 'COR', 'AZ');
INSERT INTO REFVIS VALUES ('CAMISOLA', 'COR', 'VM');

-- tipos de documento de venda (ENTIDADE 2) e um de compra, que a lista não mostra
INSERT INTO TPDOC VALUES ('FA', 'Fatura', 2, 1, 0);
INSERT INTO TPDOC VALUES ('GR', 'Guia de remessa', 2, 2, 1);
INSERT INTO TPDOC VALUES ('VFA', 'Fatura de fornecedor', 1, 1, 0);
INSERT INTO NOMSERIE VALUES ('FA', 1, 'Série 1');
INSERT INTO NOMSERIE VALUES ('FA', 2, 'Série Madeira');
INSERT INTO NOMSERIE VALUES ('GR', 1, 'Série 1');

-- regimes de IVA: continente e Madeira (MERCADO 2)
INSERT INTO RGIVA VALUES (1, 23, 13, 6, 0, 1);
INSERT INTO RGIVA VALUES (2, 22, 12, 5, 0, 2);

-- FA 1/1 de 2026, do continente: uma linha por código de IVA, uma de comentário e uma sem artigo
INSERT INTO DOCGCCAB VALUES ('FA', 1, 1, 2026, 1);
INSERT INTO DOCGCLIN VALUES ('FA', 1, 1, 2026, 1, 'CANETA', 'Caneta azul', 2);
INSERT INTO DOCGCLIN VALUES ('FA', 1, 1, 2026, 1, 'LIVRO', 'Livro de receitas', 1);
INSERT INTO DOCGCLIN VALUES ('FA', 1, 1, 2026, 1, 'PAO', 'Pão de forma', 3);
INSERT INTO DOCGCLIN VALUES ('FA', 1, 1, 2026, 1, 'SELO', 'Selo', 5);
INSERT INTO DOCGCLIN VALUES ('FA', 1, 1, 2026, 2, '', 'Comentário', 0);
INSERT INTO DOCGCLIN VALUES ('FA', 1, 1, 2026, 1, '', 'Linha sem artigo', 1);
-- FA 2/1 de 2026, da Madeira: sem IVA
INSERT INTO DOCGCCAB VALUES ('FA', 2, 1, 2026, 2);
INSERT INTO DOCGCLIN VALUES ('FA', 2, 1, 2026, 1, 'CANETA', 'Caneta azul', 4);
INSERT INTO DOCGCLIN VALUES ('FA', 2, 1, 2026, 1, 'SELO', 'Selo', 1);
