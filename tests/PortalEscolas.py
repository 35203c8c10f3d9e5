#!/usr/bin/env python3
"""Writes tests/PortalEscolas.xlsx: a small export of the schools' enrolment portal in the layout that
ImportadorXLSX reads (the header row holds the portal's column names; every cell is text). Run it again
after changing the rows below:  python3 tests/PortalEscolas.py"""
import os
import zipfile
from xml.sax.saxutils import escape

OPCAO = ["Codigo Escola DGRHE {n}", "Nome Escola {n}", "Tem Irmaos {n}", "Info Irmao {n}", "E E Morada Emprego {n}",
         "Modalidade Ensino {n}", "Tipo Curso {n}", "Curso {n}", "Ano Tipo Grau {n}", "Regime Ensino {n}",
         "Nivel Ensino {n}", "Disciplinas Opcao {n}", "Lingua Estrangeira {n}", "Lingua Estrangeira Alternativa {n}",
         "Aceita Disciplinas Oferecidas {n}"]
COLUNAS = (["Data Submissao", "N Processo", "Estado Atual da Matricula", "Matricula fora de prazo", "Tipo Relacao",
            "Nome Completo EE", "Endereco Residencia EE", "Postal Residencia EE", "Localidade Residencia EE", "Email EE",
            "Endereco Emprego EE", "Postal Emprego EE", "Localidade Emprego EE", "N Telemovel EE",
            "Nome Completo Aluno", "Tipo Documento", "Nr de Documento", "Nascimento Aluno", "Endereco Aluno",
            "Codigo Postal Aluno", "Localidade Aluno", "Codigo Escalao Abono Familia", "Pais Menores Estudantes",
            "Necessidades Especificas", "PEI"]
           + [c.format(n=n) for n in range(1, 6) for c in OPCAO]
           + ["Nome Escola Sit Anterior", "Codigo Escola Misi Sit Anterior", "Codigo Agrup Misi Sit Anterior"])


def opcao(n, codigo, nome, ano="1", nivel="Básico", irmaos="Não"):
    return {f"Codigo Escola DGRHE {n}": codigo, f"Nome Escola {n}": nome, f"Tem Irmaos {n}": irmaos,
            f"Modalidade Ensino {n}": "Ensino Regular", f"Ano Tipo Grau {n}": ano, f"Regime Ensino {n}": "Diurno",
            f"Nivel Ensino {n}": nivel, f"Aceita Disciplinas Oferecidas {n}": "Sim"}


def linha(processo, estado, nome, documento, **mais):
    r = {"Data Submissao": "2021-04-20", "N Processo": processo, "Estado Atual da Matricula": estado,
         "Matricula fora de prazo": "Não", "Tipo Relacao": "Mãe", "Nome Completo Aluno": nome,
         "Tipo Documento": "Cartão de Cidadão", "Nr de Documento": documento, "Nascimento Aluno": "2015-05-05",
         "Pais Menores Estudantes": "Não", "Necessidades Especificas": "Não", "PEI": "Não"}
    r.update(mais)
    return r


LINHAS = [
    # a pupil the school does not know: last year's school and the escalão from the sheet
    linha("P2021100", "Submetida", "Carolina Nova Ramos", "39000001 1 ZZ1",
          **{"Nascimento Aluno": "2009-05-05", "Nome Completo EE": "Sandra Nova Ramos",
             "Endereco Residencia EE": "Rua Nova, 3", "Postal Residencia EE": "4700-001",
             "Localidade Residencia EE": "Localidade Teste", "Email EE": "sandra@exemplo.pt",
             "N Telemovel EE": "912000001", "Endereco Aluno": "Rua Nova, 3", "Codigo Postal Aluno": "4700-001",
             "Localidade Aluno": "Localidade Teste", "Codigo Escalao Abono Familia": "Escalão 3",
             "Nome Escola Sit Anterior": "Escola Básica do Vale", "Codigo Escola Misi Sit Anterior": "344002",
             "Codigo Agrup Misi Sit Anterior": "172431", "Lingua Estrangeira 1": "LE II - Francês"},
          **opcao(1, "343901", "Escola Básica e Secundária Teste", ano="7", irmaos="Sim"),
          **opcao(2, "344001", "Escola Secundária do Vale", ano="7")),
    # a pupil enrolled here last year (Diogo, 5.º ano, did not pass): schools by code, by name and a private one
    linha("P2021101", "Submetida", "Diogo Ferreira Lopes", "31000005 4 ZZ5",
          **{"Nascimento Aluno": "05/11/2009", "Matricula fora de prazo": "Sim", "Tipo Relacao": "Avó",
             "Nome Completo EE": "Rosa Lopes", "Endereco Residencia EE": "Avenida do Mar, 90",
             "Postal Residencia EE": "4710-250", "Localidade Residencia EE": "Aldeia do Vale",
             "Endereco Aluno": "Rua Nova, 7", "Codigo Postal Aluno": "4710-250", "Localidade Aluno": "Aldeia do Vale",
             "Codigo Escalao Abono Familia": "Escalão A", "Necessidades Especificas": "Sim"},
          **opcao(1, "999999", "Escola Secundária do Vale", ano="7"),
          **opcao(2, "343901", "Escola Básica e Secundária Teste", ano="7"), **opcao(3, "1", "Colégio Teste", ano="7")),
    # annulled on the portal: its application, if any, is deleted
    linha("P2021199", "Anulado", "Vasco Anulado Reis", "39000099 9 ZZ9",
          **opcao(1, "343901", "Escola Básica e Secundária Teste", ano="7")),
    # an application for the 1.º ano only: not one for the 7.º ano
    linha("P2021102", "Submetida", "Rita Primeiro Alves", "39000002 2 ZZ2", **opcao(1, "343902", "Escola Básica n.º 1 Teste")),
]


def celula(ref, texto, partilhados):
    if texto not in partilhados:
        partilhados[texto] = len(partilhados)
    return f'<c r="{ref}" t="s"><v>{partilhados[texto]}</v></c>'


def letra(i):
    s = ""
    i += 1
    while i:
        i, r = divmod(i - 1, 26)
        s = chr(65 + r) + s
    return s


def escreve(caminho, colunas=COLUNAS, linhas=LINHAS):
    partilhados = {}
    xml_linhas = []
    for n, valores in enumerate([dict(zip(colunas, colunas))] + linhas, start=1):
        cel = "".join(celula(f"{letra(i)}{n}", valores[c], partilhados)
                      for i, c in enumerate(colunas) if valores.get(c, "") != "")
        xml_linhas.append(f'<row r="{n}">{cel}</row>')
    folha = ('<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
             '<worksheet xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main">'
             f'<sheetData>{"".join(xml_linhas)}</sheetData></worksheet>')
    sst = ('<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
           f'<sst xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main" count="{len(partilhados)}" '
           f'uniqueCount="{len(partilhados)}">'
           + "".join(f"<si><t>{escape(t)}</t></si>" for t in partilhados) + "</sst>")
    ficheiros = {
        "[Content_Types].xml": '<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
            '<Types xmlns="http://schemas.openxmlformats.org/package/2006/content-types">'
            '<Default Extension="rels" ContentType="application/vnd.openxmlformats-package.relationships+xml"/>'
            '<Default Extension="xml" ContentType="application/xml"/>'
            '<Override PartName="/xl/workbook.xml" ContentType="application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml"/>'
            '<Override PartName="/xl/worksheets/sheet1.xml" ContentType="application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml"/>'
            '<Override PartName="/xl/sharedStrings.xml" ContentType="application/vnd.openxmlformats-officedocument.spreadsheetml.sharedStrings+xml"/>'
            '</Types>',
        "_rels/.rels": '<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
            '<Relationships xmlns="http://schemas.openxmlformats.org/package/2006/relationships">'
            '<Relationship Id="rId1" Type="http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument" Target="xl/workbook.xml"/>'
            '</Relationships>',
        "xl/workbook.xml": '<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
            '<workbook xmlns="http://schemas.openxmlformats.org/spreadsheetml/2006/main" '
            'xmlns:r="http://schemas.openxmlformats.org/officeDocument/2006/relationships">'
            '<sheets><sheet name="Candidaturas" sheetId="1" r:id="rId1"/></sheets></workbook>',
        "xl/_rels/workbook.xml.rels": '<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
            '<Relationships xmlns="http://schemas.openxmlformats.org/package/2006/relationships">'
            '<Relationship Id="rId1" Type="http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet" Target="worksheets/sheet1.xml"/>'
            '<Relationship Id="rId2" Type="http://schemas.openxmlformats.org/officeDocument/2006/relationships/sharedStrings" Target="sharedStrings.xml"/>'
            '</Relationships>',
        "xl/worksheets/sheet1.xml": folha,
        "xl/sharedStrings.xml": sst,
    }
    with zipfile.ZipFile(caminho, "w", zipfile.ZIP_DEFLATED) as z:
        for nome, texto in ficheiros.items():
            info = zipfile.ZipInfo(nome, (2021, 4, 20, 0, 0, 0))
            info.compress_type = zipfile.ZIP_DEFLATED
            z.writestr(info, texto.encode("utf-8"))


if __name__ == "__main__":
    escreve(os.path.join(os.path.dirname(os.path.abspath(__file__)), "PortalEscolas.xlsx"))
