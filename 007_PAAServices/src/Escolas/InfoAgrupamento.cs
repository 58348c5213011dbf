/*
 * Carries the agrupamento's contact details. InfoAgrupamentoService.Get copies them from the
 * InovarDal Escola built with key 1. If anything throws while loading, the exception is swallowed
 * and an empty InfoAgrupamento comes back with every field null, so callers must allow for missing
 * values.
 */
using System;
using InovarDal.DALIDENT;
using MilaLia.Core.Extensions.Data;

namespace PAAServices.Escolas
{
    public class InfoAgrupamento
    {
        public string Nome { get; set; }
        public string Morada { get; set; }
        public string Telefone { get; set; }
        public string Telemovel { get; set; }
        public string Fax { get; set; }
    }
    public class InfoAgrupamentoService
    {
        public static InfoAgrupamento Get()
        {
            try
            {
                InfoAgrupamento e = new InfoAgrupamento();
                InovarDal.DALIDENT.Escola dal = new InovarDal.DALIDENT.Escola(1);
                e.Nome = dal.NomeEscola;
                e.Morada = dal.Morada;
                e.Telefone = dal.Telefone;
                e.Telemovel = dal.Telemovel;
                e.Fax = dal.Fax;

                return e;
            }
            catch (Exception)
            {
            }
            return new InfoAgrupamento();
        }
    }
}
