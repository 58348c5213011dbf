namespace PAAServices.Utilizadores
{
	public class Utilizador
	{
		public int ID { get; set; }
		public string Nome { get; set; }
		public string Login { get; set; }

        /// <summary>
        /// Se nome estiver vazio devolve o Login
        /// </summary>
        public string NomeAMostrar {
            get
            {
                // A Nome made only of whitespace counts as empty, so Login is shown instead.
                return string.IsNullOrWhiteSpace(this.Nome) ? this.Login : this.Nome;
            }
        }

	}


    
}
