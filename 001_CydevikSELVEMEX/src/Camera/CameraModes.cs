namespace Cydevik.SELVEMEX.Camera
{
    /// <summary>
    /// white_balance_mode
    /// </summary>
    public enum white_balance_mode
    {
        /// <summary>
        /// wb_auto 
        /// </summary>
        wb_auto,
        /// <summary>
        /// wb_cloudy 
        /// </summary>
        wb_cloudy,
        /// <summary>
        /// wb_daylight 
        /// </summary>
        wb_daylight,
        /// <summary>
        /// wb_fluorescent_1 
        /// </summary>
        wb_fluorescent_1,
        /// <summary>
        /// wb_fluorescent_2 
        /// </summary>
        wb_fluorescent_2,
        /// <summary>
        /// wb_light_bulb 
        /// </summary>
        wb_light_bulb,
    };
    /// <summary>
    /// save_mode
    /// </summary>
    public enum save_mode
    {
        /// <summary>
        /// auto_save
        /// </summary>
        auto_save,
        /// <summary>
        /// manual_save 
        /// </summary>
        manual_save
    };
    /// <summary>
    /// frame_rate_mode 
    /// </summary>
    public enum frame_rate_mode
    {
        /// <summary>
        /// rate_auto
        /// </summary>
        rate_auto = 1,
        /// <summary>
        /// rate_day_manual 
        /// </summary>
        rate_day_manual = 2,
        /// <summary>
        /// rate_night_manual 
        /// </summary>
        rate_night_manual = 3
    };
    /// <summary>
    /// effect mode 
    /// </summary>
    public enum effect_mode
    {
        /// <summary>
        /// effect_none 
        /// </summary>
        effect_none =0,
        /// <summary>
        /// effect_negative 
        /// </summary>
        effect_negative = 1,
        /// <summary>
        /// effect_embossing 
        /// </summary>
        effect_embossing = 2,
        /// <summary>
        /// effect_black_n_white 
        /// </summary>
        effect_black_n_white = 3,
        /// <summary>
        /// effect_sketch 
        /// </summary>
        effect_sketch = 4,
        /// <summary>
        /// effect_solarization 
        /// </summary>
        effect_solarization = 5,
        /// <summary>
        /// effect_sephia 
        /// </summary>
        effect_sephia = 6,
        /// <summary>
        /// effect_aqua 
        /// </summary>
        effect_aqua = 7,
        /// <summary>
        /// effect_posterize 
        /// </summary>
        effect_posterize = 8,
        /// <summary>
        /// effect_warm 
        /// </summary>
        effect_warm = 9,
        /// <summary>
        /// effect_cool 
        /// </summary>
        effect_cool = 10,
        /// <summary>
        /// effect_antique 
        /// </summary>
        effect_antique = 11,
        /// <summary>
        /// effect_moonlight 
        /// </summary>
        effect_moonlight = 12,
        /// <summary>
        /// effect_fog 
        /// </summary>
        effect_fog = 13,
        /// <summary>
        /// effect_gray 
        /// </summary>
        effect_gray = 14,
        /// <summary>
        /// effect_violet 
        /// </summary>
        effect_violet = 15
    };
    /// <summary>
    /// rotation_degree
    /// </summary>
    public enum rotation_degree
    {
        /// <summary>
        /// rotate_default 
        /// </summary>
        rotate_default = 0,
        /// <summary>
        /// rotate_0
        /// </summary>
        rotate_0 = 1,
        /// <summary>
        /// rotate_90 
        /// </summary>
        rotate_90 = 2,
        /// <summary>
        /// rotate_180 
        /// </summary>
        rotate_180 = 3,
        /// <summary>
        /// rotate_270 
        /// </summary>
        rotate_270 = 4
    };
    /// <summary>
    /// flip_mode 
    /// </summary>
    public enum flip_mode
    {
        /// <summary>
        /// flip_x
        /// </summary>
        flip_x = 1,
        /// <summary>
        /// flip_y 
        /// </summary>
        flip_y = 2,
        /// <summary>
        /// flip_x_y 
        /// </summary>
        flip_x_y = 3,
        /// <summary>
        /// flip_origin 
        /// </summary>
        flip_origin = 4
    };
}
