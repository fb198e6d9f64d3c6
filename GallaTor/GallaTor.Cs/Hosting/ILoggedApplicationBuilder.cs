namespace GallaTor.Hosting;

/// <summary>Constructeur d'application accompagné de la fabrique de loggers utilisée pendant sa configuration.</summary>
public interface ILoggedApplicationBuilder<TBuilder, TLoggerFactory>
{
	TBuilder ApplicationBuilder { get; }

	TLoggerFactory LoggerFactory { get; }
}
